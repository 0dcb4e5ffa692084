' Client-side SOAP calls that send report lookups, a print-queue request and cloud file and folder
' operations to a remote web service, each returning a ClasseResultado. Each operation follows the
' same chain: a blocking function passes its arguments as an object array to the inherited Invoke
' and casts the first returned element. A short Async overload forwards Nothing as userState to
' the full overload, which lazily stores a completion callback in a per-operation field and calls
' InvokeAsync. The private On...OperationCompleted handler then turns the base class's
' InvokeCompletedEventArgs into the operation's own event args and raises its Completed event.
' Url, Timeout and the other connection properties are inherited from SoapHttpClientProtocol and
' shared by every call made on one instance. Option Strict Off lets callers pass loosely typed
' values that are converted at run time, so a bad conversion throws before any request is built.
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
        ''' Starts the print-queue request without blocking the caller. ormWPPJson and ExtraInfos
        ''' are plain strings sent exactly as given, so any structure inside them must already be
        ''' built by the caller. The userState comes back unchanged in the Completed event args, so
        ''' overlapping calls can be matched to their replies, and the same object can be handed to
        ''' the inherited CancelAsync.
        ''' </summary>
        Public Overloads Sub ConsumidorImpressosColocarWPPFilaPendentesAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal ormWPPJson As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            ' The callback delegate is created on the first async call and kept in the field for
            ' later calls, so the same handler serves every call of this operation on this
            ' instance.
            If (Me.ConsumidorImpressosColocarWPPFilaPendentesOperationCompleted Is Nothing) Then
                Me.ConsumidorImpressosColocarWPPFilaPendentesOperationCompleted = AddressOf Me.OnConsumidorImpressosColocarWPPFilaPendentesOperationCompleted
            End If
            ' The array order and count must match the parameter list of the method named in the
            ' string, because the base class serializes the values by position against that
            ' method's parameters. The call returns at once, and the reply is delivered through
            ' the callback on the synchronization context captured here, which in a Windows Forms
            ' app is the UI thread.
            Me.InvokeAsync("ConsumidorImpressosColocarWPPFilaPendentes", New Object() {ApiKeyV2, NS, Usuario, Origem, ormWPPJson, ExtraInfos, TipoResultado, TimeOut}, Me.ConsumidorImpressosColocarWPPFilaPendentesOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Callback handed to InvokeAsync. The base class calls it with an InvokeCompletedEventArgs
        ''' that holds the raw results array, any exception, the cancel flag and the caller's
        ''' userState.
        ''' </summary>
        Private Sub OnConsumidorImpressosColocarWPPFilaPendentesOperationCompleted(ByVal arg As Object)
            ' Tests the event's hidden backing delegate, which VB names after the event plus an
            ' Event suffix. When nobody has subscribed, the reply, including any Error, is dropped
            ' without notice.
            If (Not (Me.ConsumidorImpressosColocarWPPFilaPendentesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are passed through unchanged, so a
                ' subscriber should look at Error and Cancelled before it relies on the result.
                RaiseEvent ConsumidorImpressosColocarWPPFilaPendentesCompleted(Me, New ConsumidorImpressosColocarWPPFilaPendentesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The first argument becomes the SOAPAction header. With Literal use and the Wrapped
        ''' style, each parameter is sent as a child element named after that parameter, inside one
        ''' element named after the operation in the request namespace. Renaming a parameter here
        ''' therefore changes the XML that goes on the wire.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/CalroliaApiLaudoGetByPaciente", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CalroliaApiLaudoGetByPaciente(ByVal key As String, ByVal NSCliente As String, ByVal CodPaciente As Integer, ByVal DataInicio As String, ByVal DataFim As String) As ClasseResultado
            ' Blocks until the reply arrives or the inherited Timeout elapses. A SOAP fault
            ' surfaces as SoapException, and a transport failure or timeout surfaces as
            ' WebException. CodPaciente is sent as an integer element, while DataInicio and
            ' DataFim are unparsed strings.
            Dim results() As Object = Me.Invoke("CalroliaApiLaudoGetByPaciente", New Object() {key, NSCliente, CodPaciente, DataInicio, DataFim})
            ' Element 0 is the deserialized return value, and it is the only element because there
            ' are no ByRef parameters. A Nothing there stays Nothing through CType, so callers
            ' should allow for a Nothing result.
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Calling this overload with (k, ns, 1507, d1, d2) is the same as calling the full
        ''' overload with Nothing as the sixth argument. Two such calls in flight then carry the
        ''' same userState, so the handler cannot tell them apart.
        ''' </summary>
        Public Overloads Sub CalroliaApiLaudoGetByPacienteAsync(ByVal key As String, ByVal NSCliente As String, ByVal CodPaciente As Integer, ByVal DataInicio As String, ByVal DataFim As String)
            Me.CalroliaApiLaudoGetByPacienteAsync(key, NSCliente, CodPaciente, DataInicio, DataFim, Nothing)
        End Sub
        
        Public Overloads Sub CalroliaApiLaudoGetByPacienteAsync(ByVal key As String, ByVal NSCliente As String, ByVal CodPaciente As Integer, ByVal DataInicio As String, ByVal DataFim As String, ByVal userState As Object)
            ' The delegate is created once per instance and reused for later lookups by patient.
            If (Me.CalroliaApiLaudoGetByPacienteOperationCompleted Is Nothing) Then
                Me.CalroliaApiLaudoGetByPacienteOperationCompleted = AddressOf Me.OnCalroliaApiLaudoGetByPacienteOperationCompleted
            End If
            ' The five values keep the declared order, for example {key, NSCliente, 1507,
            ' DataInicio, DataFim}, and CodPaciente is already an Integer at this point. The
            ' method returns before the service answers.
            Me.InvokeAsync("CalroliaApiLaudoGetByPaciente", New Object() {key, NSCliente, CodPaciente, DataInicio, DataFim}, Me.CalroliaApiLaudoGetByPacienteOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs when the patient lookup finishes, fails or is cancelled, and is called by the base
        ''' class rather than by user code.
        ''' </summary>
        Private Sub OnCalroliaApiLaudoGetByPacienteOperationCompleted(ByVal arg As Object)
            ' With no handler attached to CalroliaApiLaudoGetByPacienteCompleted, the outcome of
            ' the async lookup is discarded.
            If (Not (Me.CalroliaApiLaudoGetByPacienteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The event args object wraps the same four values, and the result inside it is
                ' only meaningful when Error is Nothing and Cancelled is False.
                RaiseEvent CalroliaApiLaudoGetByPacienteCompleted(Me, New CalroliaApiLaudoGetByPacienteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same SOAPAction scheme and namespaces as the other operations. Only the action suffix
        ''' differs, and it has to match the operation name the service expects.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/CalroliaApiLaudoGetByCodExamPaci", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CalroliaApiLaudoGetByCodExamPaci(ByVal key As String, ByVal NSCliente As String, ByVal CodExamPaci As Integer, ByVal TipoRetornoLaudo As Integer) As ClasseResultado
            ' TipoRetornoLaudo is sent as a plain integer and is not range-checked here, so which
            ' values are accepted is decided by the service. CodExamPaci goes as an integer
            ' element as well.
            Dim results() As Object = Me.Invoke("CalroliaApiLaudoGetByCodExamPaci", New Object() {key, NSCliente, CodExamPaci, TipoRetornoLaudo})
            ' Casts the single returned element. An unexpected type throws InvalidCastException
            ' here, after the request has already been answered.
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Forwards with userState Nothing, so a call like (key, ns, 88, 2) behaves exactly like
        ''' the five-argument overload with Nothing at the end.
        ''' </summary>
        Public Overloads Sub CalroliaApiLaudoGetByCodExamPaciAsync(ByVal key As String, ByVal NSCliente As String, ByVal CodExamPaci As Integer, ByVal TipoRetornoLaudo As Integer)
            Me.CalroliaApiLaudoGetByCodExamPaciAsync(key, NSCliente, CodExamPaci, TipoRetornoLaudo, Nothing)
        End Sub
        
        Public Overloads Sub CalroliaApiLaudoGetByCodExamPaciAsync(ByVal key As String, ByVal NSCliente As String, ByVal CodExamPaci As Integer, ByVal TipoRetornoLaudo As Integer, ByVal userState As Object)
            ' The delegate is created lazily and reused by later calls for this operation.
            If (Me.CalroliaApiLaudoGetByCodExamPaciOperationCompleted Is Nothing) Then
                Me.CalroliaApiLaudoGetByCodExamPaciOperationCompleted = AddressOf Me.OnCalroliaApiLaudoGetByCodExamPaciOperationCompleted
            End If
            ' The array maps by position to key, NSCliente, CodExamPaci and TipoRetornoLaudo, so
            ' swapping the two integers would send each value under the other element's name.
            Me.InvokeAsync("CalroliaApiLaudoGetByCodExamPaci", New Object() {key, NSCliente, CodExamPaci, TipoRetornoLaudo}, Me.CalroliaApiLaudoGetByCodExamPaciOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion path for the lookup by exam code, reached only through the callback stored
        ''' above.
        ''' </summary>
        Private Sub OnCalroliaApiLaudoGetByCodExamPaciOperationCompleted(ByVal arg As Object)
            ' Skips building the event args when nothing is subscribed.
            If (Not (Me.CalroliaApiLaudoGetByCodExamPaciCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Passes the raw results array on unchanged. Reading the result is left to the
                ' event args class and its subscriber.
                RaiseEvent CalroliaApiLaudoGetByCodExamPaciCompleted(Me, New CalroliaApiLaudoGetByCodExamPaciCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' TimeOut is only a value in the request body. It does not change the client's own Timeout
        ''' property, so a slow reply is still cut off by that property whatever number goes here.
        ''' DtInicial and DtFinal are sent as given, without parsing, so their format must already
        ''' be one the service accepts. CodPaciente is a String here but an Integer in
        ''' CalroliaApiLaudoGetByPaciente. Because Option Strict is Off, passing a non-numeric
        ''' string to the Integer version compiles, then throws InvalidCastException before any
        ''' request is sent.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorLaudoObterLaudosExbicao", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorLaudoObterLaudosExbicao(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal CodPaciente As String, ByVal DtInicial As String, ByVal DtFinal As String, ByVal Origem As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' All ten values keep the declared order. Usuario and Origem travel as body elements
            ' next to the key, not through the inherited Credentials property.
            Dim results() As Object = Me.Invoke("ConsumidorLaudoObterLaudosExbicao", New Object() {ApiKeyV2, NS, Usuario, CodPaciente, DtInicial, DtFinal, Origem, ExtraInfos, TipoResultado, TimeOut})
            ' Element 0 holds the service's answer, and Nothing stays Nothing through the cast.
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Forwards with userState Nothing. Use the full overload when several report lists may be
        ''' requested at once and the replies must be told apart.
        ''' </summary>
        Public Overloads Sub ConsumidorLaudoObterLaudosExbicaoAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal CodPaciente As String, ByVal DtInicial As String, ByVal DtFinal As String, ByVal Origem As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            Me.ConsumidorLaudoObterLaudosExbicaoAsync(ApiKeyV2, NS, Usuario, CodPaciente, DtInicial, DtFinal, Origem, ExtraInfos, TipoResultado, TimeOut, Nothing)
        End Sub
        
        ''' <summary>
        ''' Non-blocking version of the report-list request, with the same ten arguments plus the
        ''' userState that is echoed back in the Completed event.
        ''' </summary>
        Public Overloads Sub ConsumidorLaudoObterLaudosExbicaoAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal CodPaciente As String, ByVal DtInicial As String, ByVal DtFinal As String, ByVal Origem As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            ' The callback field is filled on the first call and reused afterwards.
            If (Me.ConsumidorLaudoObterLaudosExbicaoOperationCompleted Is Nothing) Then
                Me.ConsumidorLaudoObterLaudosExbicaoOperationCompleted = AddressOf Me.OnConsumidorLaudoObterLaudosExbicaoOperationCompleted
            End If
            ' Same ten values in the same order as the blocking call. The TimeOut value again
            ' travels only in the body, while the inherited Timeout still governs how long the
            ' base class waits.
            Me.InvokeAsync("ConsumidorLaudoObterLaudosExbicao", New Object() {ApiKeyV2, NS, Usuario, CodPaciente, DtInicial, DtFinal, Origem, ExtraInfos, TipoResultado, TimeOut}, Me.ConsumidorLaudoObterLaudosExbicaoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raised on the captured context once the report-list request ends.
        ''' </summary>
        Private Sub OnConsumidorLaudoObterLaudosExbicaoOperationCompleted(ByVal arg As Object)
            ' Without a subscriber, any reply or error from the async report-list call is lost.
            If (Not (Me.ConsumidorLaudoObterLaudosExbicaoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Copies the outcome into the operation-specific args unchanged.
                RaiseEvent ConsumidorLaudoObterLaudosExbicaoCompleted(Me, New ConsumidorLaudoObterLaudosExbicaoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' CodCabLaudo and CodPaciente are strings here, so the client does no numeric conversion
        ''' and malformed identifiers reach the service unchanged.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorLaudoObterLaudoExbicaoById", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorLaudoObterLaudoExbicaoById(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal CodCabLaudo As String, ByVal CodPaciente As String, ByVal Origem As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' Nine values in declared order. CodCabLaudo comes before CodPaciente, and each lands
            ' in the element of the same name.
            Dim results() As Object = Me.Invoke("ConsumidorLaudoObterLaudoExbicaoById", New Object() {ApiKeyV2, NS, Usuario, CodCabLaudo, CodPaciente, Origem, ExtraInfos, TipoResultado, TimeOut})
            ' Returns the single deserialized result. A cast failure here means the reply was
            ' answered but had an unexpected type.
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Forwards with userState Nothing, which leaves overlapping single-report requests
        ''' indistinguishable in the handler.
        ''' </summary>
        Public Overloads Sub ConsumidorLaudoObterLaudoExbicaoByIdAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal CodCabLaudo As String, ByVal CodPaciente As String, ByVal Origem As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            Me.ConsumidorLaudoObterLaudoExbicaoByIdAsync(ApiKeyV2, NS, Usuario, CodCabLaudo, CodPaciente, Origem, ExtraInfos, TipoResultado, TimeOut, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the single-report request and returns at once. The completion arrives later
        ''' through the callback set up below.
        ''' </summary>
        Public Overloads Sub ConsumidorLaudoObterLaudoExbicaoByIdAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal CodCabLaudo As String, ByVal CodPaciente As String, ByVal Origem As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            ' The delegate is created only the first time and then reused.
            If (Me.ConsumidorLaudoObterLaudoExbicaoByIdOperationCompleted Is Nothing) Then
                Me.ConsumidorLaudoObterLaudoExbicaoByIdOperationCompleted = AddressOf Me.OnConsumidorLaudoObterLaudoExbicaoByIdOperationCompleted
            End If
            ' The argument order must stay aligned with ConsumidorLaudoObterLaudoExbicaoById's
            ' parameter list, because serialization is positional.
            Me.InvokeAsync("ConsumidorLaudoObterLaudoExbicaoById", New Object() {ApiKeyV2, NS, Usuario, CodCabLaudo, CodPaciente, Origem, ExtraInfos, TipoResultado, TimeOut}, Me.ConsumidorLaudoObterLaudoExbicaoByIdOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion path for the single-report request.
        ''' </summary>
        Private Sub OnConsumidorLaudoObterLaudoExbicaoByIdOperationCompleted(ByVal arg As Object)
            ' Skips raising when no handler is attached, so the result of this async call is then
            ' discarded.
            If (Not (Me.ConsumidorLaudoObterLaudoExbicaoByIdCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error, Cancelled and UserState are passed through exactly as the base class
                ' reported them.
                RaiseEvent ConsumidorLaudoObterLaudoExbicaoByIdCompleted(Me, New ConsumidorLaudoObterLaudoExbicaoByIdCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Authenticates with NS, Usuario and PWD, which go in the SOAP body as ordinary string
        ''' elements like the other arguments. Pasta names the folder whose free space is asked for.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorNuvemObterEspacoLivreDataCenter", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorNuvemObterEspacoLivreDataCenter(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal Pasta As String) As ClasseResultado
            ' Five values in declared order. This operation has no DataCenter flag, unlike the
            ' file operations that follow.
            Dim results() As Object = Me.Invoke("ConsumidorNuvemObterEspacoLivreDataCenter", New Object() {NS, Usuario, PWD, Origem, Pasta})
            ' Element 0 carries the answer, and the shape of the free-space value inside
            ' ClasseResultado is defined by that class.
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Forwards with userState Nothing to the six-argument overload.
        ''' </summary>
        Public Overloads Sub ConsumidorNuvemObterEspacoLivreDataCenterAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal Pasta As String)
            Me.ConsumidorNuvemObterEspacoLivreDataCenterAsync(NS, Usuario, PWD, Origem, Pasta, Nothing)
        End Sub
        
        ''' <summary>
        ''' Non-blocking free-space query. The userState is echoed back for matching replies and can
        ''' be passed to CancelAsync.
        ''' </summary>
        Public Overloads Sub ConsumidorNuvemObterEspacoLivreDataCenterAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal Pasta As String, ByVal userState As Object)
            ' The callback is created once and kept for later free-space queries.
            If (Me.ConsumidorNuvemObterEspacoLivreDataCenterOperationCompleted Is Nothing) Then
                Me.ConsumidorNuvemObterEspacoLivreDataCenterOperationCompleted = AddressOf Me.OnConsumidorNuvemObterEspacoLivreDataCenterOperationCompleted
            End If
            ' Positional array in the same order as the blocking call's parameters.
            Me.InvokeAsync("ConsumidorNuvemObterEspacoLivreDataCenter", New Object() {NS, Usuario, PWD, Origem, Pasta}, Me.ConsumidorNuvemObterEspacoLivreDataCenterOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Handles completion of the free-space query.
        ''' </summary>
        Private Sub OnConsumidorNuvemObterEspacoLivreDataCenterOperationCompleted(ByVal arg As Object)
            ' The outcome is dropped when no one subscribes to
            ' ConsumidorNuvemObterEspacoLivreDataCenterCompleted.
            If (Not (Me.ConsumidorNuvemObterEspacoLivreDataCenterCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Forwards the base-class outcome unchanged to subscribers.
                RaiseEvent ConsumidorNuvemObterEspacoLivreDataCenterCompleted(Me, New ConsumidorNuvemObterEspacoLivreDataCenterCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' DataCenter is serialized as an XML boolean. Passing True sends a DataCenter element with
        ''' the text true, and False sends false. Pasta is the folder whose contents are listed.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorNuvemObterListaArquivos", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorNuvemObterListaArquivos(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal DataCenter As Boolean, ByVal Pasta As String) As ClasseResultado
            ' Six values in declared order. The Boolean sits between Origem and Pasta in both the
            ' array and the XML.
            Dim results() As Object = Me.Invoke("ConsumidorNuvemObterListaArquivos", New Object() {NS, Usuario, PWD, Origem, DataCenter, Pasta})
            ' The list comes back inside the single returned ClasseResultado.
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Forwards with userState Nothing.
        ''' </summary>
        Public Overloads Sub ConsumidorNuvemObterListaArquivosAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal DataCenter As Boolean, ByVal Pasta As String)
            Me.ConsumidorNuvemObterListaArquivosAsync(NS, Usuario, PWD, Origem, DataCenter, Pasta, Nothing)
        End Sub
        
        ''' <summary>
        ''' Non-blocking file-list request with the same six arguments plus userState.
        ''' </summary>
        Public Overloads Sub ConsumidorNuvemObterListaArquivosAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal DataCenter As Boolean, ByVal Pasta As String, ByVal userState As Object)
            ' Lazily creates and caches the completion delegate.
            If (Me.ConsumidorNuvemObterListaArquivosOperationCompleted Is Nothing) Then
                Me.ConsumidorNuvemObterListaArquivosOperationCompleted = AddressOf Me.OnConsumidorNuvemObterListaArquivosOperationCompleted
            End If
            ' The array order must match ConsumidorNuvemObterListaArquivos's parameters for the
            ' values to reach the right elements.
            Me.InvokeAsync("ConsumidorNuvemObterListaArquivos", New Object() {NS, Usuario, PWD, Origem, DataCenter, Pasta}, Me.ConsumidorNuvemObterListaArquivosOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion path for the file-list request.
        ''' </summary>
        Private Sub OnConsumidorNuvemObterListaArquivosOperationCompleted(ByVal arg As Object)
            ' No subscriber means the listing, or its error, is not seen by anyone.
            If (Not (Me.ConsumidorNuvemObterListaArquivosCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Packs results, error, cancel flag and userState into the list-specific event
                ' args.
                RaiseEvent ConsumidorNuvemObterListaArquivosCompleted(Me, New ConsumidorNuvemObterListaArquivosCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Arquivo identifies a single file, and DataCenter selects which storage the request
        ''' refers to, as in the listing call. The reply is fully deserialized before Invoke
        ''' returns.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorNuvemObterArquivo", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorNuvemObterArquivo(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal DataCenter As Boolean, ByVal Arquivo As String) As ClasseResultado
            ' Six values in declared order, the same layout as the list, delete and copy requests.
            Dim results() As Object = Me.Invoke("ConsumidorNuvemObterArquivo", New Object() {NS, Usuario, PWD, Origem, DataCenter, Arquivo})
            ' The file data, if any, is wherever ClasseResultado carries it. This method only
            ' casts the first element.
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Forwards with userState Nothing.
        ''' </summary>
        Public Overloads Sub ConsumidorNuvemObterArquivoAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal DataCenter As Boolean, ByVal Arquivo As String)
            Me.ConsumidorNuvemObterArquivoAsync(NS, Usuario, PWD, Origem, DataCenter, Arquivo, Nothing)
        End Sub
        
        ''' <summary>
        ''' Non-blocking file fetch. The callback and the userState echo work exactly as in the
        ''' other async overloads.
        ''' </summary>
        Public Overloads Sub ConsumidorNuvemObterArquivoAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal DataCenter As Boolean, ByVal Arquivo As String, ByVal userState As Object)
            ' The delegate is created on first use and reused.
            If (Me.ConsumidorNuvemObterArquivoOperationCompleted Is Nothing) Then
                Me.ConsumidorNuvemObterArquivoOperationCompleted = AddressOf Me.OnConsumidorNuvemObterArquivoOperationCompleted
            End If
            ' The positional array must stay in step with ConsumidorNuvemObterArquivo's parameter
            ' list.
            Me.InvokeAsync("ConsumidorNuvemObterArquivo", New Object() {NS, Usuario, PWD, Origem, DataCenter, Arquivo}, Me.ConsumidorNuvemObterArquivoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Handles completion of the file fetch.
        ''' </summary>
        Private Sub OnConsumidorNuvemObterArquivoOperationCompleted(ByVal arg As Object)
            ' When unsubscribed, the fetched result is discarded.
            If (Not (Me.ConsumidorNuvemObterArquivoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Forwards the outcome unchanged.
                RaiseEvent ConsumidorNuvemObterArquivoCompleted(Me, New ConsumidorNuvemObterArquivoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The delete request is one round trip. If a timeout raises WebException, the client
        ''' cannot tell whether the service already removed the file, so a retry may target a file
        ''' that is already gone.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorNuvemEliminarArquivo", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorNuvemEliminarArquivo(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal DataCenter As Boolean, ByVal Arquivo As String) As ClasseResultado
            ' Same six-value layout as ConsumidorNuvemObterArquivo, with Arquivo as the target
            ' name.
            Dim results() As Object = Me.Invoke("ConsumidorNuvemEliminarArquivo", New Object() {NS, Usuario, PWD, Origem, DataCenter, Arquivo})
            ' Any success or failure detail for the delete is inside the returned ClasseResultado,
            ' because this method does not inspect it.
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Forwards with userState Nothing.
        ''' </summary>
        Public Overloads Sub ConsumidorNuvemEliminarArquivoAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal DataCenter As Boolean, ByVal Arquivo As String)
            Me.ConsumidorNuvemEliminarArquivoAsync(NS, Usuario, PWD, Origem, DataCenter, Arquivo, Nothing)
        End Sub
        
        ''' <summary>
        ''' Non-blocking delete. The caller learns the outcome only through
        ''' ConsumidorNuvemEliminarArquivoCompleted.
        ''' </summary>
        Public Overloads Sub ConsumidorNuvemEliminarArquivoAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal DataCenter As Boolean, ByVal Arquivo As String, ByVal userState As Object)
            ' Caches the callback on first use.
            If (Me.ConsumidorNuvemEliminarArquivoOperationCompleted Is Nothing) Then
                Me.ConsumidorNuvemEliminarArquivoOperationCompleted = AddressOf Me.OnConsumidorNuvemEliminarArquivoOperationCompleted
            End If
            ' Keeps the declared argument order so Arquivo lands in the Arquivo element.
            Me.InvokeAsync("ConsumidorNuvemEliminarArquivo", New Object() {NS, Usuario, PWD, Origem, DataCenter, Arquivo}, Me.ConsumidorNuvemEliminarArquivoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion path for the delete.
        ''' </summary>
        Private Sub OnConsumidorNuvemEliminarArquivoOperationCompleted(ByVal arg As Object)
            ' A delete started asynchronously with no subscriber still runs on the service, but
            ' its result goes unseen.
            If (Not (Me.ConsumidorNuvemEliminarArquivoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Forwards the delete outcome unchanged.
                RaiseEvent ConsumidorNuvemEliminarArquivoCompleted(Me, New ConsumidorNuvemEliminarArquivoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends only one name, NomePasta, alongside the usual identity values and DataCenter flag.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorNuvemCopiarArquivo", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorNuvemCopiarArquivo(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal DataCenter As Boolean, ByVal NomePasta As String) As ClasseResultado
            ' Six values in declared order, with NomePasta last.
            Dim results() As Object = Me.Invoke("ConsumidorNuvemCopiarArquivo", New Object() {NS, Usuario, PWD, Origem, DataCenter, NomePasta})
            ' Returns the cast first element.
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Forwards with userState Nothing.
        ''' </summary>
        Public Overloads Sub ConsumidorNuvemCopiarArquivoAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal DataCenter As Boolean, ByVal NomePasta As String)
            Me.ConsumidorNuvemCopiarArquivoAsync(NS, Usuario, PWD, Origem, DataCenter, NomePasta, Nothing)
        End Sub
        
        ''' <summary>
        ''' Non-blocking copy request with the same arguments plus userState.
        ''' </summary>
        Public Overloads Sub ConsumidorNuvemCopiarArquivoAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal DataCenter As Boolean, ByVal NomePasta As String, ByVal userState As Object)
            ' The delegate is created once and then reused.
            If (Me.ConsumidorNuvemCopiarArquivoOperationCompleted Is Nothing) Then
                Me.ConsumidorNuvemCopiarArquivoOperationCompleted = AddressOf Me.OnConsumidorNuvemCopiarArquivoOperationCompleted
            End If
            ' The positional order must match ConsumidorNuvemCopiarArquivo's parameters.
            Me.InvokeAsync("ConsumidorNuvemCopiarArquivo", New Object() {NS, Usuario, PWD, Origem, DataCenter, NomePasta}, Me.ConsumidorNuvemCopiarArquivoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion path for the copy request.
        ''' </summary>
        Private Sub OnConsumidorNuvemCopiarArquivoOperationCompleted(ByVal arg As Object)
            ' Skips raising the event when it has no handlers.
            If (Not (Me.ConsumidorNuvemCopiarArquivoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Forwards the copy outcome unchanged.
                RaiseEvent ConsumidorNuvemCopiarArquivoCompleted(Me, New ConsumidorNuvemCopiarArquivoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' NomeAntigo and NomeNovo are separate elements named after the parameters. Swapping the
        ''' values in the call renames in the opposite direction, and no error is raised on the
        ''' client.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorNuvemRenomearArquivo", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorNuvemRenomearArquivo(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal DataCenter As Boolean, ByVal NomeAntigo As String, ByVal NomeNovo As String) As ClasseResultado
            ' Seven values. Position 6 goes to NomeAntigo and position 7 to NomeNovo.
            Dim results() As Object = Me.Invoke("ConsumidorNuvemRenomearArquivo", New Object() {NS, Usuario, PWD, Origem, DataCenter, NomeAntigo, NomeNovo})
            ' Returns the single cast result.
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Forwards with userState Nothing.
        ''' </summary>
        Public Overloads Sub ConsumidorNuvemRenomearArquivoAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal DataCenter As Boolean, ByVal NomeAntigo As String, ByVal NomeNovo As String)
            Me.ConsumidorNuvemRenomearArquivoAsync(NS, Usuario, PWD, Origem, DataCenter, NomeAntigo, NomeNovo, Nothing)
        End Sub
        
        ''' <summary>
        ''' Non-blocking rename with userState echoed back in the Completed event.
        ''' </summary>
        Public Overloads Sub ConsumidorNuvemRenomearArquivoAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal DataCenter As Boolean, ByVal NomeAntigo As String, ByVal NomeNovo As String, ByVal userState As Object)
            ' Caches the callback delegate.
            If (Me.ConsumidorNuvemRenomearArquivoOperationCompleted Is Nothing) Then
                Me.ConsumidorNuvemRenomearArquivoOperationCompleted = AddressOf Me.OnConsumidorNuvemRenomearArquivoOperationCompleted
            End If
            ' Keeps NomeAntigo before NomeNovo, matching the declared parameters.
            Me.InvokeAsync("ConsumidorNuvemRenomearArquivo", New Object() {NS, Usuario, PWD, Origem, DataCenter, NomeAntigo, NomeNovo}, Me.ConsumidorNuvemRenomearArquivoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion path for the rename.
        ''' </summary>
        Private Sub OnConsumidorNuvemRenomearArquivoOperationCompleted(ByVal arg As Object)
            ' Without a subscriber, a failed rename started this way is not reported.
            If (Not (Me.ConsumidorNuvemRenomearArquivoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Forwards the rename outcome unchanged.
                RaiseEvent ConsumidorNuvemRenomearArquivoCompleted(Me, New ConsumidorNuvemRenomearArquivoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' NomePasta is the folder to create, sent as given with no path handling on the client.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorNuvemCriarPasta", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorNuvemCriarPasta(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal DataCenter As Boolean, ByVal NomePasta As String) As ClasseResultado
            ' Six values in declared order.
            Dim results() As Object = Me.Invoke("ConsumidorNuvemCriarPasta", New Object() {NS, Usuario, PWD, Origem, DataCenter, NomePasta})
            ' Returns the cast first element.
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Forwards with userState Nothing.
        ''' </summary>
        Public Overloads Sub ConsumidorNuvemCriarPastaAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal DataCenter As Boolean, ByVal NomePasta As String)
            Me.ConsumidorNuvemCriarPastaAsync(NS, Usuario, PWD, Origem, DataCenter, NomePasta, Nothing)
        End Sub
        
        ''' <summary>
        ''' Non-blocking folder creation.
        ''' </summary>
        Public Overloads Sub ConsumidorNuvemCriarPastaAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal DataCenter As Boolean, ByVal NomePasta As String, ByVal userState As Object)
            ' The delegate is created on first use.
            If (Me.ConsumidorNuvemCriarPastaOperationCompleted Is Nothing) Then
                Me.ConsumidorNuvemCriarPastaOperationCompleted = AddressOf Me.OnConsumidorNuvemCriarPastaOperationCompleted
            End If
            ' The positional array must match ConsumidorNuvemCriarPasta's parameter list.
            Me.InvokeAsync("ConsumidorNuvemCriarPasta", New Object() {NS, Usuario, PWD, Origem, DataCenter, NomePasta}, Me.ConsumidorNuvemCriarPastaOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion path for folder creation.
        ''' </summary>
        Private Sub OnConsumidorNuvemCriarPastaOperationCompleted(ByVal arg As Object)
            ' The result is discarded when nothing is subscribed.
            If (Not (Me.ConsumidorNuvemCriarPastaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Forwards the creation outcome unchanged.
                RaiseEvent ConsumidorNuvemCriarPastaCompleted(Me, New ConsumidorNuvemCriarPastaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The first five values identify the caller, as in the other cloud calls. NSCompartilhar,
        ''' UsuarioCompartilhar and PastaCompartilhar describe the share, each as its own element.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorNuvemCompartilharPasta", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorNuvemCompartilharPasta(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal DataCenter As Boolean, ByVal NSCompartilhar As String, ByVal UsuarioCompartilhar As String, ByVal PastaCompartilhar As String) As ClasseResultado
            ' Eight values in declared order. The three share values follow DataCenter and must
            ' stay in that sequence.
            Dim results() As Object = Me.Invoke("ConsumidorNuvemCompartilharPasta", New Object() {NS, Usuario, PWD, Origem, DataCenter, NSCompartilhar, UsuarioCompartilhar, PastaCompartilhar})
            ' Returns the service's single ClasseResultado, and a Nothing element stays Nothing.
            Return CType(results(0),ClasseResultado)
        End Function
        
    End Class
    
End Namespace
