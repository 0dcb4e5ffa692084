' Exposes remote SOAP operations for messages, files and exam reports as methods of a
' SOAP-over-HTTP client proxy, each operation built from the same pieces. A synchronous function
' sends its arguments through the base class Invoke and casts the first element of the reply. Two
' async overloads send the same arguments through InvokeAsync. A private callback turns the base
' class completion data into a typed event-args object and raises the matching Completed event.
' Shared state per operation is a lazily created callback delegate field and the event's backing
' field, and the string passed to Invoke or InvokeAsync must name an attributed method of this
' class.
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
        ''' Convenience overload that passes Nothing as userState, so handlers of the Completed
        ''' event see Nothing in UserState and cannot tell overlapping calls of this operation apart
        ''' by that value.
        ''' </summary>
        Public Overloads Sub ConsumidorMensagemObterMensagensAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal Opcoes As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            Me.ConsumidorMensagemObterMensagensAsync(NS, Usuario, PWD, Origem, Opcoes, TipoResultado, TimeOut, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the remote call without blocking the caller; the outcome, success or failure,
        ''' arrives only through the ConsumidorMensagemObterMensagensCompleted event, never as a
        ''' return value or exception here.
        ''' </summary>
        Public Overloads Sub ConsumidorMensagemObterMensagensAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal Opcoes As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            ' The callback delegate is created on the first async call and kept in the field, so
            ' later calls reuse the same instance instead of allocating a new delegate each time.
            If (Me.ConsumidorMensagemObterMensagensOperationCompleted Is Nothing) Then
                Me.ConsumidorMensagemObterMensagensOperationCompleted = AddressOf Me.OnConsumidorMensagemObterMensagensOperationCompleted
            End If
            ' InvokeAsync looks up serialization metadata by the operation name string, so the
            ' string must match the attributed synchronous method of this class exactly, and the
            ' array must list values in that method's parameter order; swapping two Integer slots
            ' such as Opcoes and TipoResultado would compile but send wrong values.
            Me.InvokeAsync("ConsumidorMensagemObterMensagens", New Object() {NS, Usuario, PWD, Origem, Opcoes, TipoResultado, TimeOut}, Me.ConsumidorMensagemObterMensagensOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Receives the base class completion object after the remote call ends and forwards it as
        ''' the operation's typed Completed event.
        ''' </summary>
        Private Sub OnConsumidorMensagemObterMensagensOperationCompleted(ByVal arg As Object)
            ' VB exposes an event's handler list through the implicit field named after the event
            ' plus "Event"; when nothing is attached it is Nothing, and the result, including any
            ' error, is simply dropped.
            If (Not (Me.ConsumidorMensagemObterMensagensCompletedEvent) Is Nothing) Then
                ' The object handed to this callback by InvokeAsync is an
                ' InvokeCompletedEventArgs, so this cast holds for every call routed through the
                ' delegate set above.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The whole Results array is handed over with Error, Cancelled and UserState; the
                ' typed args object decides which element is the return value, and handlers should
                ' check Error before reading it.
                RaiseEvent ConsumidorMensagemObterMensagensCompleted(Me, New ConsumidorMensagemObterMensagensCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Document/literal wrapped style: the request body is one element named after the
        ''' operation containing one child per parameter, named after the parameter, so renaming a
        ''' parameter here changes the XML sent and the service may no longer recognise it.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://servicos.example/ConsumidorMensagemObterEliminarMensagens", RequestNamespace:="http://servicos.example/", ResponseNamespace:="http://servicos.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorMensagemObterEliminarMensagens(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal Opcoes As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' Invoke blocks until the reply arrives; a SOAP fault from the service surfaces as a
            ' thrown exception rather than a returned value, and transport failures throw as well.
            Dim results() As Object = Me.Invoke("ConsumidorMensagemObterEliminarMensagens", New Object() {NS, Usuario, PWD, Origem, Opcoes, TipoResultado, TimeOut})
            ' Element 0 holds the operation's return value; CType passes Nothing through unchanged
            ' but throws InvalidCastException if the deserialized object is of another type.
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Forwards with userState Nothing; every call made this way delivers the same Nothing in
        ''' the completed event, so the handler cannot tell which request finished.
        ''' </summary>
        Public Overloads Sub ConsumidorMensagemObterEliminarMensagensAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal Opcoes As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            Me.ConsumidorMensagemObterEliminarMensagensAsync(NS, Usuario, PWD, Origem, Opcoes, TipoResultado, TimeOut, Nothing)
        End Sub
        
        ''' <summary>
        ''' Same argument list as the synchronous ConsumidorMensagemObterEliminarMensagens; the
        ''' reply is delivered through ConsumidorMensagemObterEliminarMensagensCompleted.
        ''' </summary>
        Public Overloads Sub ConsumidorMensagemObterEliminarMensagensAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal Opcoes As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            ' Created once and reused; the field is checked for Nothing only here, so it must not
            ' be reset while calls are pending.
            If (Me.ConsumidorMensagemObterEliminarMensagensOperationCompleted Is Nothing) Then
                Me.ConsumidorMensagemObterEliminarMensagensOperationCompleted = AddressOf Me.OnConsumidorMensagemObterEliminarMensagensOperationCompleted
            End If
            ' Opcoes, TipoResultado and TimeOut are passed as given, with no range check here, so
            ' invalid values reach the service unchanged and only its reply shows the effect.
            Me.InvokeAsync("ConsumidorMensagemObterEliminarMensagens", New Object() {NS, Usuario, PWD, Origem, Opcoes, TipoResultado, TimeOut}, Me.ConsumidorMensagemObterEliminarMensagensOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Callback bound by the lazy assignment above; it runs once per completed async call of
        ''' this operation.
        ''' </summary>
        Private Sub OnConsumidorMensagemObterEliminarMensagensOperationCompleted(ByVal arg As Object)
            ' Skips building event args when no handler is attached, so an unobserved failure
            ' leaves no trace.
            If (Not (Me.ConsumidorMensagemObterEliminarMensagensCompletedEvent) Is Nothing) Then
                ' The cast relies on InvokeAsync always passing InvokeCompletedEventArgs to this
                ' delegate.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' UserState is copied through unchanged, which is how a caller that supplied its
                ' own token matches this completion to its request.
                RaiseEvent ConsumidorMensagemObterEliminarMensagensCompleted(Me, New ConsumidorMensagemObterEliminarMensagensCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Eight wire parameters; DataMensagem and HoraMensagem travel as plain strings, so
        ''' whatever date and time text the caller builds is sent verbatim with no parsing or
        ''' formatting in this class.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://servicos.example/ConsumidorMensagemEliminarMensagem", RequestNamespace:="http://servicos.example/", ResponseNamespace:="http://servicos.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorMensagemEliminarMensagem(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal DataMensagem As String, ByVal HoraMensagem As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' The array order mirrors the parameter list: DataMensagem is the fifth element and
            ' HoraMensagem the sixth, matching the fifth and sixth child elements the serializer
            ' writes.
            Dim results() As Object = Me.Invoke("ConsumidorMensagemEliminarMensagem", New Object() {NS, Usuario, PWD, Origem, DataMensagem, HoraMensagem, TipoResultado, TimeOut})
            ' Returns the ClasseResultado built from the reply element; Nothing is returned as
            ' Nothing, so callers should check it before use.
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Shorter overload that supplies Nothing as userState to the full overload below.
        ''' </summary>
        Public Overloads Sub ConsumidorMensagemEliminarMensagemAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal DataMensagem As String, ByVal HoraMensagem As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            Me.ConsumidorMensagemEliminarMensagemAsync(NS, Usuario, PWD, Origem, DataMensagem, HoraMensagem, TipoResultado, TimeOut, Nothing)
        End Sub
        
        ''' <summary>
        ''' The full async overload forwards the same eight values as the synchronous function plus
        ''' the caller's userState.
        ''' </summary>
        Public Overloads Sub ConsumidorMensagemEliminarMensagemAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal DataMensagem As String, ByVal HoraMensagem As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            ' Lazily assigns the per-operation callback so the delegate field is only populated
            ' once async use begins.
            If (Me.ConsumidorMensagemEliminarMensagemOperationCompleted Is Nothing) Then
                Me.ConsumidorMensagemEliminarMensagemOperationCompleted = AddressOf Me.OnConsumidorMensagemEliminarMensagemOperationCompleted
            End If
            ' The string must stay equal to the synchronous method's name because InvokeAsync uses
            ' that method's attribute and parameter metadata to build the request.
            Me.InvokeAsync("ConsumidorMensagemEliminarMensagem", New Object() {NS, Usuario, PWD, Origem, DataMensagem, HoraMensagem, TipoResultado, TimeOut}, Me.ConsumidorMensagemEliminarMensagemOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Converts the base completion data into
        ''' ConsumidorMensagemEliminarMensagemCompletedEventArgs before raising the event.
        ''' </summary>
        Private Sub OnConsumidorMensagemEliminarMensagemOperationCompleted(ByVal arg As Object)
            ' With no subscribers the event is not raised and the reply is discarded.
            If (Not (Me.ConsumidorMensagemEliminarMensagemCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error, Cancelled and UserState are passed unchanged, so a failed call still
                ' raises the event with Error set.
                RaiseEvent ConsumidorMensagemEliminarMensagemCompleted(Me, New ConsumidorMensagemEliminarMensagemCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The widest operation in this group, with ten parameters; EstacaoOrigem, Destino,
        ''' TipoDestino and Mensagem are all strings, so their order in the array below is the only
        ''' thing keeping them apart.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://servicos.example/ConsumidorMensagemEnviarMensagem", RequestNamespace:="http://servicos.example/", ResponseNamespace:="http://servicos.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorMensagemEnviarMensagem(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal EstacaoOrigem As String, ByVal Destino As String, ByVal TipoDestino As String, ByVal Mensagem As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' Mensagem is the eighth element; moving it would silently send the text as another
            ' parameter because all four neighbours share the String type.
            Dim results() As Object = Me.Invoke("ConsumidorMensagemEnviarMensagem", New Object() {NS, Usuario, PWD, Origem, EstacaoOrigem, Destino, TipoDestino, Mensagem, TipoResultado, TimeOut})
            ' Element 0 is the reply's return value, cast to ClasseResultado.
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Forwards to the full overload with Nothing as userState.
        ''' </summary>
        Public Overloads Sub ConsumidorMensagemEnviarMensagemAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal EstacaoOrigem As String, ByVal Destino As String, ByVal TipoDestino As String, ByVal Mensagem As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            Me.ConsumidorMensagemEnviarMensagemAsync(NS, Usuario, PWD, Origem, EstacaoOrigem, Destino, TipoDestino, Mensagem, TipoResultado, TimeOut, Nothing)
        End Sub
        
        ''' <summary>
        ''' The request is sent through InvokeAsync and this method returns at once;
        ''' ConsumidorMensagemEnviarMensagemCompleted reports the outcome.
        ''' </summary>
        Public Overloads Sub ConsumidorMensagemEnviarMensagemAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal EstacaoOrigem As String, ByVal Destino As String, ByVal TipoDestino As String, ByVal Mensagem As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            ' One delegate per operation, created here on first use and reused afterwards.
            If (Me.ConsumidorMensagemEnviarMensagemOperationCompleted Is Nothing) Then
                Me.ConsumidorMensagemEnviarMensagemOperationCompleted = AddressOf Me.OnConsumidorMensagemEnviarMensagemOperationCompleted
            End If
            ' Arguments are listed in the same order as the synchronous function so the serializer
            ' maps each to the right child element.
            Me.InvokeAsync("ConsumidorMensagemEnviarMensagem", New Object() {NS, Usuario, PWD, Origem, EstacaoOrigem, Destino, TipoDestino, Mensagem, TipoResultado, TimeOut}, Me.ConsumidorMensagemEnviarMensagemOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Delivers the completed send-message call to subscribers as a typed event.
        ''' </summary>
        Private Sub OnConsumidorMensagemEnviarMensagemOperationCompleted(ByVal arg As Object)
            ' Raises nothing when the handler list is empty.
            If (Not (Me.ConsumidorMensagemEnviarMensagemCompletedEvent) Is Nothing) Then
                ' Safe cast given the delegate is only passed to InvokeAsync.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results is handed over whole; the typed event args chooses which element to
                ' expose.
                RaiseEvent ConsumidorMensagemEnviarMensagemCompleted(Me, New ConsumidorMensagemEnviarMensagemCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Unlike most operations here this one has no TipoResultado parameter: the request carries
        ''' only NS, Usuario, PWD, Origem, NomeArquivo and TimeOut.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://servicos.example/ConsumidorGeralObterArquivo", RequestNamespace:="http://servicos.example/", ResponseNamespace:="http://servicos.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorGeralObterArquivo(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeArquivo As String, ByVal TimeOut As Integer) As ClasseResultado
            ' Six values in the array, matching the six parameters of this method.
            Dim results() As Object = Me.Invoke("ConsumidorGeralObterArquivo", New Object() {NS, Usuario, PWD, Origem, NomeArquivo, TimeOut})
            ' The file request still returns a ClasseResultado rather than raw bytes; contrast
            ' ConsumidorGeralObterAtualizacaoArquivo, which returns Byte() directly.
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Passes Nothing as userState to the full overload.
        ''' </summary>
        Public Overloads Sub ConsumidorGeralObterArquivoAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeArquivo As String, ByVal TimeOut As Integer)
            Me.ConsumidorGeralObterArquivoAsync(NS, Usuario, PWD, Origem, NomeArquivo, TimeOut, Nothing)
        End Sub
        
        ''' <summary>
        ''' Same six arguments as the synchronous call, plus a userState echoed back in the
        ''' completion event.
        ''' </summary>
        Public Overloads Sub ConsumidorGeralObterArquivoAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeArquivo As String, ByVal TimeOut As Integer, ByVal userState As Object)
            ' Lazily binds the completion callback for this operation.
            If (Me.ConsumidorGeralObterArquivoOperationCompleted Is Nothing) Then
                Me.ConsumidorGeralObterArquivoOperationCompleted = AddressOf Me.OnConsumidorGeralObterArquivoOperationCompleted
            End If
            ' The name string ties this async call to the synchronous method's serialization
            ' metadata.
            Me.InvokeAsync("ConsumidorGeralObterArquivo", New Object() {NS, Usuario, PWD, Origem, NomeArquivo, TimeOut}, Me.ConsumidorGeralObterArquivoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs when the async file request ends, successfully or not.
        ''' </summary>
        Private Sub OnConsumidorGeralObterArquivoOperationCompleted(ByVal arg As Object)
            ' No subscribers means no event and the result is lost.
            If (Not (Me.ConsumidorGeralObterArquivoCompletedEvent) Is Nothing) Then
                ' Completion data supplied by InvokeAsync.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Wraps Results, Error, Cancelled and UserState into the operation's typed event
                ' args.
                RaiseEvent ConsumidorGeralObterArquivoCompleted(Me, New ConsumidorGeralObterArquivoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The XmlElementAttribute with DataType base64Binary makes the serializer write the
        ''' Arquivo bytes as base64 text, which grows the payload by about a third: a 3000-byte file
        ''' becomes 4000 characters inside the request element.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://servicos.example/ConsumidorGeralEnviarArquivo", RequestNamespace:="http://servicos.example/", ResponseNamespace:="http://servicos.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorGeralEnviarArquivo(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeArquivo As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal Arquivo() As Byte, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' The byte array is placed sixth in the argument array, between NomeArquivo and
            ' TipoResultado, matching the parameter list.
            Dim results() As Object = Me.Invoke("ConsumidorGeralEnviarArquivo", New Object() {NS, Usuario, PWD, Origem, NomeArquivo, Arquivo, TipoResultado, TimeOut})
            ' Returns the ClasseResultado reported by the service for the upload.
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' This overload's Arquivo parameter carries no base64 attribute of its own; the encoding
        ''' still applies because InvokeAsync serializes using the attributed synchronous method
        ''' found by name.
        ''' </summary>
        Public Overloads Sub ConsumidorGeralEnviarArquivoAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeArquivo As String, ByVal Arquivo() As Byte, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            ' Forwards with Nothing as userState.
            Me.ConsumidorGeralEnviarArquivoAsync(NS, Usuario, PWD, Origem, NomeArquivo, Arquivo, TipoResultado, TimeOut, Nothing)
        End Sub
        
        ''' <summary>
        ''' Full async overload; the byte array is serialized when the request is written, and it is
        ''' not copied here, so it should stay unmodified until the Completed event fires.
        ''' </summary>
        Public Overloads Sub ConsumidorGeralEnviarArquivoAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeArquivo As String, ByVal Arquivo() As Byte, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            ' Created once per instance on first async upload.
            If (Me.ConsumidorGeralEnviarArquivoOperationCompleted Is Nothing) Then
                Me.ConsumidorGeralEnviarArquivoOperationCompleted = AddressOf Me.OnConsumidorGeralEnviarArquivoOperationCompleted
            End If
            ' Same eight-element order as the synchronous call, with the byte array in the sixth
            ' slot.
            Me.InvokeAsync("ConsumidorGeralEnviarArquivo", New Object() {NS, Usuario, PWD, Origem, NomeArquivo, Arquivo, TipoResultado, TimeOut}, Me.ConsumidorGeralEnviarArquivoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Turns the upload's completion data into the typed Completed event.
        ''' </summary>
        Private Sub OnConsumidorGeralEnviarArquivoOperationCompleted(ByVal arg As Object)
            ' Only raises when at least one handler is attached.
            If (Not (Me.ConsumidorGeralEnviarArquivoCompletedEvent) Is Nothing) Then
                ' The argument is the InvokeCompletedEventArgs supplied for this call.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error is set instead of a result when the upload failed; handlers should check
                ' it first.
                RaiseEvent ConsumidorGeralEnviarArquivoCompleted(Me, New ConsumidorGeralEnviarArquivoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Mixes Integer filters, CodPaciente and StatusExame, with DataInicial and DataFinal as
        ''' strings; no date validation or ordering check between the two dates happens in this
        ''' class.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://servicos.example/ConsumidorLaudoObterListaExames", RequestNamespace:="http://servicos.example/", ResponseNamespace:="http://servicos.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorLaudoObterListaExames(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal StatusExame As Integer, ByVal DataInicial As String, ByVal DataFinal As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' Ten values in declared order; the two Integer codes precede the two date strings.
            Dim results() As Object = Me.Invoke("ConsumidorLaudoObterListaExames", New Object() {NS, Usuario, PWD, Origem, CodPaciente, StatusExame, DataInicial, DataFinal, TipoResultado, TimeOut})
            ' The exam list reply is returned as ClasseResultado.
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Shorter overload that supplies Nothing as userState.
        ''' </summary>
        Public Overloads Sub ConsumidorLaudoObterListaExamesAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal StatusExame As Integer, ByVal DataInicial As String, ByVal DataFinal As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            Me.ConsumidorLaudoObterListaExamesAsync(NS, Usuario, PWD, Origem, CodPaciente, StatusExame, DataInicial, DataFinal, TipoResultado, TimeOut, Nothing)
        End Sub
        
        ''' <summary>
        ''' Async form of the exam list query; the reply arrives through
        ''' ConsumidorLaudoObterListaExamesCompleted.
        ''' </summary>
        Public Overloads Sub ConsumidorLaudoObterListaExamesAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal StatusExame As Integer, ByVal DataInicial As String, ByVal DataFinal As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            ' Lazy one-time delegate assignment for this operation.
            If (Me.ConsumidorLaudoObterListaExamesOperationCompleted Is Nothing) Then
                Me.ConsumidorLaudoObterListaExamesOperationCompleted = AddressOf Me.OnConsumidorLaudoObterListaExamesOperationCompleted
            End If
            ' Operation name and argument order must stay in step with the synchronous method
            ' above.
            Me.InvokeAsync("ConsumidorLaudoObterListaExames", New Object() {NS, Usuario, PWD, Origem, CodPaciente, StatusExame, DataInicial, DataFinal, TipoResultado, TimeOut}, Me.ConsumidorLaudoObterListaExamesOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for the async exam list query.
        ''' </summary>
        Private Sub OnConsumidorLaudoObterListaExamesOperationCompleted(ByVal arg As Object)
            ' Skips the event when nobody subscribes.
            If (Not (Me.ConsumidorLaudoObterListaExamesCompletedEvent) Is Nothing) Then
                ' Cast of the base class completion object.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Passes the full result set and status to the typed event args.
                RaiseEvent ConsumidorLaudoObterListaExamesCompleted(Me, New ConsumidorLaudoObterListaExamesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Selects by a single Integer, CodCabecalhoLaudo, plus TipoResultado and TimeOut; seven
        ''' parameters in all.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://servicos.example/ConsumidorLaudoObterListaExamesPaciente", RequestNamespace:="http://servicos.example/", ResponseNamespace:="http://servicos.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorLaudoObterListaExamesPaciente(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodCabecalhoLaudo As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' Seven-element array matching the seven declared parameters.
            Dim results() As Object = Me.Invoke("ConsumidorLaudoObterListaExamesPaciente", New Object() {NS, Usuario, PWD, Origem, CodCabecalhoLaudo, TipoResultado, TimeOut})
            ' Returns the reply as ClasseResultado.
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing as userState.
        ''' </summary>
        Public Overloads Sub ConsumidorLaudoObterListaExamesPacienteAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodCabecalhoLaudo As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            Me.ConsumidorLaudoObterListaExamesPacienteAsync(NS, Usuario, PWD, Origem, CodCabecalhoLaudo, TipoResultado, TimeOut, Nothing)
        End Sub
        
        ''' <summary>
        ''' Async form; completion is signalled by ConsumidorLaudoObterListaExamesPacienteCompleted.
        ''' </summary>
        Public Overloads Sub ConsumidorLaudoObterListaExamesPacienteAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodCabecalhoLaudo As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            ' First async call creates the reusable callback delegate.
            If (Me.ConsumidorLaudoObterListaExamesPacienteOperationCompleted Is Nothing) Then
                Me.ConsumidorLaudoObterListaExamesPacienteOperationCompleted = AddressOf Me.OnConsumidorLaudoObterListaExamesPacienteOperationCompleted
            End If
            ' The operation name string selects the attributed synchronous method's metadata.
            Me.InvokeAsync("ConsumidorLaudoObterListaExamesPaciente", New Object() {NS, Usuario, PWD, Origem, CodCabecalhoLaudo, TipoResultado, TimeOut}, Me.ConsumidorLaudoObterListaExamesPacienteOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises the typed completion event for this operation.
        ''' </summary>
        Private Sub OnConsumidorLaudoObterListaExamesPacienteOperationCompleted(ByVal arg As Object)
            ' No handlers means the result is discarded.
            If (Not (Me.ConsumidorLaudoObterListaExamesPacienteCompletedEvent) Is Nothing) Then
                ' InvokeAsync supplies this completion object.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' UserState is echoed back so callers can correlate overlapping requests.
                RaiseEvent ConsumidorLaudoObterListaExamesPacienteCompleted(Me, New ConsumidorLaudoObterListaExamesPacienteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' FormatoLaudo is an Integer sent alongside CodExamePaciente; its meaning is decided by
        ''' the service, and no value is checked here.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://servicos.example/ConsumidorLaudoObterLaudoPaciente", RequestNamespace:="http://servicos.example/", ResponseNamespace:="http://servicos.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorLaudoObterLaudoPaciente(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodExamePaciente As Integer, ByVal FormatoLaudo As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' Eight values in declared order, with CodExamePaciente fifth and FormatoLaudo sixth.
            Dim results() As Object = Me.Invoke("ConsumidorLaudoObterLaudoPaciente", New Object() {NS, Usuario, PWD, Origem, CodExamePaciente, FormatoLaudo, TipoResultado, TimeOut})
            ' Returns the report reply as ClasseResultado.
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Supplies Nothing as userState.
        ''' </summary>
        Public Overloads Sub ConsumidorLaudoObterLaudoPacienteAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodExamePaciente As Integer, ByVal FormatoLaudo As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            Me.ConsumidorLaudoObterLaudoPacienteAsync(NS, Usuario, PWD, Origem, CodExamePaciente, FormatoLaudo, TipoResultado, TimeOut, Nothing)
        End Sub
        
        ''' <summary>
        ''' Async form of the report request, reported through
        ''' ConsumidorLaudoObterLaudoPacienteCompleted.
        ''' </summary>
        Public Overloads Sub ConsumidorLaudoObterLaudoPacienteAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodExamePaciente As Integer, ByVal FormatoLaudo As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            ' Delegate created once on first use.
            If (Me.ConsumidorLaudoObterLaudoPacienteOperationCompleted Is Nothing) Then
                Me.ConsumidorLaudoObterLaudoPacienteOperationCompleted = AddressOf Me.OnConsumidorLaudoObterLaudoPacienteOperationCompleted
            End If
            ' Argument order must match the synchronous method so each Integer lands in the right
            ' element.
            Me.InvokeAsync("ConsumidorLaudoObterLaudoPaciente", New Object() {NS, Usuario, PWD, Origem, CodExamePaciente, FormatoLaudo, TipoResultado, TimeOut}, Me.ConsumidorLaudoObterLaudoPacienteOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion callback for the async report request.
        ''' </summary>
        Private Sub OnConsumidorLaudoObterLaudoPacienteOperationCompleted(ByVal arg As Object)
            ' Event is raised only when handled.
            If (Not (Me.ConsumidorLaudoObterLaudoPacienteCompletedEvent) Is Nothing) Then
                ' Cast of the completion data passed by the base class.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Builds the typed args from the base completion data.
                RaiseEvent ConsumidorLaudoObterLaudoPacienteCompleted(Me, New ConsumidorLaudoObterLaudoPacienteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The only operation here returning raw bytes: the return value carries a base64Binary
        ''' attribute, so the reply text is decoded into a Byte array rather than a ClasseResultado;
        ''' DataHoraArquivo is sent as a plain string.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://servicos.example/ConsumidorGeralObterAtualizacaoArquivo", RequestNamespace:="http://servicos.example/", ResponseNamespace:="http://servicos.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorGeralObterAtualizacaoArquivo(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal Arquivo As String, ByVal DataHoraArquivo As String, ByVal TimeOut As Integer) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Seven values, with Arquivo here a String name rather than file contents.
            Dim results() As Object = Me.Invoke("ConsumidorGeralObterAtualizacaoArquivo", New Object() {NS, Usuario, PWD, Origem, Arquivo, DataHoraArquivo, TimeOut})
            ' Casts element 0 to Byte(); a reply with no content yields Nothing, which callers
            ' must handle before reading a length.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing as userState.
        ''' </summary>
        Public Overloads Sub ConsumidorGeralObterAtualizacaoArquivoAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal Arquivo As String, ByVal DataHoraArquivo As String, ByVal TimeOut As Integer)
            Me.ConsumidorGeralObterAtualizacaoArquivoAsync(NS, Usuario, PWD, Origem, Arquivo, DataHoraArquivo, TimeOut, Nothing)
        End Sub
        
        ''' <summary>
        ''' Async form; the decoded bytes reach handlers through
        ''' ConsumidorGeralObterAtualizacaoArquivoCompleted.
        ''' </summary>
        Public Overloads Sub ConsumidorGeralObterAtualizacaoArquivoAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal Arquivo As String, ByVal DataHoraArquivo As String, ByVal TimeOut As Integer, ByVal userState As Object)
            ' Lazily binds this operation's callback.
            If (Me.ConsumidorGeralObterAtualizacaoArquivoOperationCompleted Is Nothing) Then
                Me.ConsumidorGeralObterAtualizacaoArquivoOperationCompleted = AddressOf Me.OnConsumidorGeralObterAtualizacaoArquivoOperationCompleted
            End If
            ' The base64 decoding of the reply comes from the synchronous method's return
            ' attribute, located through this name string.
            Me.InvokeAsync("ConsumidorGeralObterAtualizacaoArquivo", New Object() {NS, Usuario, PWD, Origem, Arquivo, DataHoraArquivo, TimeOut}, Me.ConsumidorGeralObterAtualizacaoArquivoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion callback for the async byte download.
        ''' </summary>
        Private Sub OnConsumidorGeralObterAtualizacaoArquivoOperationCompleted(ByVal arg As Object)
            ' Without handlers the downloaded bytes are dropped.
            If (Not (Me.ConsumidorGeralObterAtualizacaoArquivoCompletedEvent) Is Nothing) Then
                ' Base class completion object for this call.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results carries the decoded Byte array at element 0 when no error occurred.
                RaiseEvent ConsumidorGeralObterAtualizacaoArquivoCompleted(Me, New ConsumidorGeralObterAtualizacaoArquivoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes a Boolean DiretorioExclusivo in place of the date string of the previous operation
        ''' and returns ClasseResultado instead of raw bytes.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://servicos.example/ConsumidorGeralObterAtualizacaoArquivoDireto", RequestNamespace:="http://servicos.example/", ResponseNamespace:="http://servicos.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorGeralObterAtualizacaoArquivoDireto(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal Arquivo As String, ByVal DiretorioExclusivo As Boolean, ByVal TimeOut As Integer) As ClasseResultado
            ' The Boolean sits sixth in the array, matching its position in the parameter list.
            Dim results() As Object = Me.Invoke("ConsumidorGeralObterAtualizacaoArquivoDireto", New Object() {NS, Usuario, PWD, Origem, Arquivo, DiretorioExclusivo, TimeOut})
            ' Returns the reply as ClasseResultado.
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Supplies Nothing as userState.
        ''' </summary>
        Public Overloads Sub ConsumidorGeralObterAtualizacaoArquivoDiretoAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal Arquivo As String, ByVal DiretorioExclusivo As Boolean, ByVal TimeOut As Integer)
            Me.ConsumidorGeralObterAtualizacaoArquivoDiretoAsync(NS, Usuario, PWD, Origem, Arquivo, DiretorioExclusivo, TimeOut, Nothing)
        End Sub
        
        ''' <summary>
        ''' Async form, reported through ConsumidorGeralObterAtualizacaoArquivoDiretoCompleted.
        ''' </summary>
        Public Overloads Sub ConsumidorGeralObterAtualizacaoArquivoDiretoAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal Arquivo As String, ByVal DiretorioExclusivo As Boolean, ByVal TimeOut As Integer, ByVal userState As Object)
            ' One delegate per instance for this operation.
            If (Me.ConsumidorGeralObterAtualizacaoArquivoDiretoOperationCompleted Is Nothing) Then
                Me.ConsumidorGeralObterAtualizacaoArquivoDiretoOperationCompleted = AddressOf Me.OnConsumidorGeralObterAtualizacaoArquivoDiretoOperationCompleted
            End If
            ' The name string must match the synchronous method exactly for serialization lookup.
            Me.InvokeAsync("ConsumidorGeralObterAtualizacaoArquivoDireto", New Object() {NS, Usuario, PWD, Origem, Arquivo, DiretorioExclusivo, TimeOut}, Me.ConsumidorGeralObterAtualizacaoArquivoDiretoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion callback for the async direct-update request.
        ''' </summary>
        Private Sub OnConsumidorGeralObterAtualizacaoArquivoDiretoOperationCompleted(ByVal arg As Object)
            ' Skips raising when no handler is attached.
            If (Not (Me.ConsumidorGeralObterAtualizacaoArquivoDiretoCompletedEvent) Is Nothing) Then
                ' Cast of the completion object from InvokeAsync.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Wraps the base completion data into the typed event args.
                RaiseEvent ConsumidorGeralObterAtualizacaoArquivoDiretoCompleted(Me, New ConsumidorGeralObterAtualizacaoArquivoDiretoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same seven parameters and types as ConsumidorGeralObterAtualizacaoArquivoDireto; only
        ''' the operation name and SOAP action differ, so mixing up the two names sends the request
        ''' to the other operation without any compile error.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://servicos.example/ConsumidorGeralObterAtualizacaoArquivoDiretoDS", RequestNamespace:="http://servicos.example/", ResponseNamespace:="http://servicos.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorGeralObterAtualizacaoArquivoDiretoDS(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal Arquivo As String, ByVal DiretorioExclusivo As Boolean, ByVal TimeOut As Integer) As ClasseResultado
            ' Seven values matching the declared parameters.
            Dim results() As Object = Me.Invoke("ConsumidorGeralObterAtualizacaoArquivoDiretoDS", New Object() {NS, Usuario, PWD, Origem, Arquivo, DiretorioExclusivo, TimeOut})
            ' Returns the reply as ClasseResultado.
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Forwards to the overload taking userState, passing Nothing, so completion handlers
        ''' receive Nothing as UserState.
        ''' </summary>
        Public Overloads Sub ConsumidorGeralObterAtualizacaoArquivoDiretoDSAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal Arquivo As String, ByVal DiretorioExclusivo As Boolean, ByVal TimeOut As Integer)
            Me.ConsumidorGeralObterAtualizacaoArquivoDiretoDSAsync(NS, Usuario, PWD, Origem, Arquivo, DiretorioExclusivo, TimeOut, Nothing)
        End Sub
        
    End Class
    
End Namespace
