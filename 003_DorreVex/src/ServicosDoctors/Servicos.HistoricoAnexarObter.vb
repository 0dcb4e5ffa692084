' Wraps a group of remote SOAP operations that attach an image to a record keyed by a patient
' code, list and read history entries, and check a messaging flag, each returning a
' ClasseResultado. Every operation has a blocking function that sends the request through the
' inherited Invoke and casts the first returned object. Most operations also have a pair of Async
' subs. The short one forwards with a Nothing user state. The full one lazily stores a
' per-operation callback, starts InvokeAsync, and later lets a private handler turn the
' framework's completion args into the operation's own event args and raise its event. The
' callback fields and event subscriptions live on the instance and are shared by every call made
' through it.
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
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.servicos.example/ConsumidorGeralPossuiAPIWhatsapp", RequestNamespace:="http://www.servicos.example/", ResponseNamespace:="http://www.servicos.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorGeralPossuiAPIWhatsapp(ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' Invoke finds the operation metadata by the name given here, writes the array as
            ' child elements of a wrapper element in the request namespace, posts it with the
            ' SOAPAction from the attribute above, and blocks until the reply arrives; a SOAP
            ' fault surfaces as a SoapException instead of a result. The array order must follow
            ' this method's parameter order, because values are bound to parameters by position.
            Dim results() As Object = Me.Invoke("ConsumidorGeralPossuiAPIWhatsapp", New Object() {NS, Usuario, Origem, ExtraInfos, TipoResultado, TimeOut})
            ' Slot 0 holds the deserialized return element; no parameter is ByRef, so there are no
            ' further slots to read.
            Return CType(results(0),ClasseResultado)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ConsumidorGeralPossuiAPIWhatsappAsync(ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            ' Passing Nothing means the completion carries Nothing in UserState, so a handler
            ' cannot tell overlapping calls of this operation apart and CancelAsync cannot single
            ' one of them out.
            Me.ConsumidorGeralPossuiAPIWhatsappAsync(NS, Usuario, Origem, ExtraInfos, TipoResultado, TimeOut, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ConsumidorGeralPossuiAPIWhatsappAsync(ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            ' The callback delegate is built on the first async call only and kept in the instance
            ' field, so later calls reuse it; two racing first calls would each store a delegate
            ' to the same handler, giving the same behaviour.
            If (Me.ConsumidorGeralPossuiAPIWhatsappOperationCompleted Is Nothing) Then
                Me.ConsumidorGeralPossuiAPIWhatsappOperationCompleted = AddressOf Me.OnConsumidorGeralPossuiAPIWhatsappOperationCompleted
            End If
            ' InvokeAsync returns at once and posts the callback through the synchronization
            ' context current at this call, so in a UI application the event is raised on the
            ' calling thread. TimeOut is sent only as a request value; the client-side wait is
            ' still limited by the inherited Timeout property.
            Me.InvokeAsync("ConsumidorGeralPossuiAPIWhatsapp", New Object() {NS, Usuario, Origem, ExtraInfos, TipoResultado, TimeOut}, Me.ConsumidorGeralPossuiAPIWhatsappOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs once for each async call of this operation, whether it ended with a reply, an error
        ''' or a cancellation; arg is the completion object created by the base class.
        ''' </summary>
        Private Sub OnConsumidorGeralPossuiAPIWhatsappOperationCompleted(ByVal arg As Object)
            ' Tests the hidden backing field of the event, so no args object is built when nobody
            ' has subscribed; in that case the outcome, including any error, is dropped without
            ' notice.
            If (Not (Me.ConsumidorGeralPossuiAPIWhatsappCompletedEvent) Is Nothing) Then
                ' InvokeAsync hands its callback an InvokeCompletedEventArgs, so this cast matches
                ' what the base class passes.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are copied unchanged, so a handler
                ' should look at Error and Cancelled first, since a failed or cancelled call
                ' carries no usable reply.
                RaiseEvent ConsumidorGeralPossuiAPIWhatsappCompleted(Me, New ConsumidorGeralPossuiAPIWhatsappCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.servicos.example/ConsumidorHistoricoAnexarImagemEx", RequestNamespace:="http://www.servicos.example/", ResponseNamespace:="http://www.servicos.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorHistoricoAnexarImagemEx(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal DataHistorico As String, ByVal Atributo As String, ByVal PosLinha As Integer, ByVal PosHistoricoDia As Integer, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal Imagem() As Byte) As ClasseResultado
            ' Imagem is written as base64 text inside the XML, so the body grows by about a third:
            ' a 300,000-byte image becomes 400,000 characters. This variant takes ApiKeyV2 where
            ' ConsumidorHistoricoAnexarImagem takes PWD, and sends no ExtraInfos, TipoResultado or
            ' TimeOut.
            Dim results() As Object = Me.Invoke("ConsumidorHistoricoAnexarImagemEx", New Object() {ApiKeyV2, NS, Usuario, Origem, CodPaciente, DataHistorico, Atributo, PosLinha, PosHistoricoDia, Imagem})
            ' Imagem is passed ByVal, so the reply carries only the result object in slot 0.
            Return CType(results(0),ClasseResultado)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ConsumidorHistoricoAnexarImagemExAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal DataHistorico As String, ByVal Atributo As String, ByVal PosLinha As Integer, ByVal PosHistoricoDia As Integer, ByVal Imagem() As Byte)
            ' The ten values reach the full overload in the same order; only the user state is
            ' added.
            Me.ConsumidorHistoricoAnexarImagemExAsync(ApiKeyV2, NS, Usuario, Origem, CodPaciente, DataHistorico, Atributo, PosLinha, PosHistoricoDia, Imagem, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ConsumidorHistoricoAnexarImagemExAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal DataHistorico As String, ByVal Atributo As String, ByVal PosLinha As Integer, ByVal PosHistoricoDia As Integer, ByVal Imagem() As Byte, ByVal userState As Object)
            ' Each operation keeps its own callback field, so completions of this call are routed
            ' to this operation's handler and never to another one.
            If (Me.ConsumidorHistoricoAnexarImagemExOperationCompleted Is Nothing) Then
                Me.ConsumidorHistoricoAnexarImagemExOperationCompleted = AddressOf Me.OnConsumidorHistoricoAnexarImagemExOperationCompleted
            End If
            ' This array must match the one in the blocking call exactly, with Imagem tenth,
            ' because both are bound to the parameters of ConsumidorHistoricoAnexarImagemEx by
            ' position.
            Me.InvokeAsync("ConsumidorHistoricoAnexarImagemEx", New Object() {ApiKeyV2, NS, Usuario, Origem, CodPaciente, DataHistorico, Atributo, PosLinha, PosHistoricoDia, Imagem}, Me.ConsumidorHistoricoAnexarImagemExOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for the ApiKeyV2 attach call; same flow as the other handlers, with
        ''' its own event and args type.
        ''' </summary>
        Private Sub OnConsumidorHistoricoAnexarImagemExOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsumidorHistoricoAnexarImagemExCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Subscribers receive ConsumidorHistoricoAnexarImagemExCompletedEventArgs, so they
                ' get this operation's outcome typed separately from the other attach call.
                RaiseEvent ConsumidorHistoricoAnexarImagemExCompleted(Me, New ConsumidorHistoricoAnexarImagemExCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.servicos.example/ConsumidorHistoricoAnexarImagem", RequestNamespace:="http://www.servicos.example/", ResponseNamespace:="http://www.servicos.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorHistoricoAnexarImagem(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal DataHistorico As String, ByVal Atributo As String, ByVal PosLinha As Integer, ByVal PosHistoricoDia As Integer, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal Imagem() As Byte, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' Thirteen values go in signature order: NS, Usuario, PWD and Origem, then the patient
            ' code, the date string, the attribute, the two position integers, the base64 image,
            ' and last ExtraInfos, TipoResultado and TimeOut.
            Dim results() As Object = Me.Invoke("ConsumidorHistoricoAnexarImagem", New Object() {NS, Usuario, PWD, Origem, CodPaciente, DataHistorico, Atributo, PosLinha, PosHistoricoDia, Imagem, ExtraInfos, TipoResultado, TimeOut})
            Return CType(results(0),ClasseResultado)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ConsumidorHistoricoAnexarImagemAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal DataHistorico As String, ByVal Atributo As String, ByVal PosLinha As Integer, ByVal PosHistoricoDia As Integer, ByVal Imagem() As Byte, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            ' Forwards all thirteen values unchanged and adds a Nothing user state.
            Me.ConsumidorHistoricoAnexarImagemAsync(NS, Usuario, PWD, Origem, CodPaciente, DataHistorico, Atributo, PosLinha, PosHistoricoDia, Imagem, ExtraInfos, TipoResultado, TimeOut, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ConsumidorHistoricoAnexarImagemAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal DataHistorico As String, ByVal Atributo As String, ByVal PosLinha As Integer, ByVal PosHistoricoDia As Integer, ByVal Imagem() As Byte, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            ' Same one-time creation of the callback, here for the PWD-based attach operation.
            If (Me.ConsumidorHistoricoAnexarImagemOperationCompleted Is Nothing) Then
                Me.ConsumidorHistoricoAnexarImagemOperationCompleted = AddressOf Me.OnConsumidorHistoricoAnexarImagemOperationCompleted
            End If
            ' Repeats the array layout of the blocking call; adding or reordering a parameter of
            ' ConsumidorHistoricoAnexarImagem means updating both arrays and both async overloads
            ' together, or the request will carry shifted values.
            Me.InvokeAsync("ConsumidorHistoricoAnexarImagem", New Object() {NS, Usuario, PWD, Origem, CodPaciente, DataHistorico, Atributo, PosLinha, PosHistoricoDia, Imagem, ExtraInfos, TipoResultado, TimeOut}, Me.ConsumidorHistoricoAnexarImagemOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises ConsumidorHistoricoAnexarImagemCompleted only when at least one handler is
        ''' attached, in the same way as the other handlers.
        ''' </summary>
        Private Sub OnConsumidorHistoricoAnexarImagemOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsumidorHistoricoAnexarImagemCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsumidorHistoricoAnexarImagemCompleted(Me, New ConsumidorHistoricoAnexarImagemCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.servicos.example/ConsumidorHistoricoObterListaHistoricos", RequestNamespace:="http://www.servicos.example/", ResponseNamespace:="http://www.servicos.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorHistoricoObterListaHistoricos(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal MaximoHistoricos As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' MaximoHistoricos is sent as given; how zero, negative or very large values are
            ' treated is decided by the service, since nothing here checks the range.
            Dim results() As Object = Me.Invoke("ConsumidorHistoricoObterListaHistoricos", New Object() {NS, Usuario, PWD, Origem, CodPaciente, MaximoHistoricos, TipoResultado, TimeOut})
            Return CType(results(0),ClasseResultado)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ConsumidorHistoricoObterListaHistoricosAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal MaximoHistoricos As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            ' Forwards with a Nothing user state, so the completion cannot be matched to a
            ' particular request.
            Me.ConsumidorHistoricoObterListaHistoricosAsync(NS, Usuario, PWD, Origem, CodPaciente, MaximoHistoricos, TipoResultado, TimeOut, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ConsumidorHistoricoObterListaHistoricosAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal MaximoHistoricos As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            ' The list operation gets its own lazily created callback, separate from the Ex list
            ' variant.
            If (Me.ConsumidorHistoricoObterListaHistoricosOperationCompleted Is Nothing) Then
                Me.ConsumidorHistoricoObterListaHistoricosOperationCompleted = AddressOf Me.OnConsumidorHistoricoObterListaHistoricosOperationCompleted
            End If
            ' Eight values in the same order as the blocking call, MaximoHistoricos sitting
            ' between CodPaciente and TipoResultado.
            Me.InvokeAsync("ConsumidorHistoricoObterListaHistoricos", New Object() {NS, Usuario, PWD, Origem, CodPaciente, MaximoHistoricos, TipoResultado, TimeOut}, Me.ConsumidorHistoricoObterListaHistoricosOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Turns the base completion into ConsumidorHistoricoObterListaHistoricosCompletedEventArgs
        ''' when a subscriber exists.
        ''' </summary>
        Private Sub OnConsumidorHistoricoObterListaHistoricosOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsumidorHistoricoObterListaHistoricosCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsumidorHistoricoObterListaHistoricosCompleted(Me, New ConsumidorHistoricoObterListaHistoricosCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.servicos.example/ConsumidorHistoricoObterListaHistoricosEx", RequestNamespace:="http://www.servicos.example/", ResponseNamespace:="http://www.servicos.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorHistoricoObterListaHistoricosEx(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal FiltrarFormatos As String, ByVal FiltrarAtributos As String, ByVal FiltrarValor As String, ByVal CamposAdicionais As String, ByVal MaximoHistoricos As Integer, ByVal Opcoes As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' The three filter strings, CamposAdicionais and the Opcoes integer pass through
            ' untouched; nothing here validates or combines them, so an empty filter string
            ' reaches the service as it is.
            Dim results() As Object = Me.Invoke("ConsumidorHistoricoObterListaHistoricosEx", New Object() {NS, Usuario, PWD, Origem, CodPaciente, FiltrarFormatos, FiltrarAtributos, FiltrarValor, CamposAdicionais, MaximoHistoricos, Opcoes, TipoResultado, TimeOut})
            Return CType(results(0),ClasseResultado)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ConsumidorHistoricoObterListaHistoricosExAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal FiltrarFormatos As String, ByVal FiltrarAtributos As String, ByVal FiltrarValor As String, ByVal CamposAdicionais As String, ByVal MaximoHistoricos As Integer, ByVal Opcoes As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            ' Forwards the thirteen values unchanged, adding only the Nothing user state.
            Me.ConsumidorHistoricoObterListaHistoricosExAsync(NS, Usuario, PWD, Origem, CodPaciente, FiltrarFormatos, FiltrarAtributos, FiltrarValor, CamposAdicionais, MaximoHistoricos, Opcoes, TipoResultado, TimeOut, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ConsumidorHistoricoObterListaHistoricosExAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal FiltrarFormatos As String, ByVal FiltrarAtributos As String, ByVal FiltrarValor As String, ByVal CamposAdicionais As String, ByVal MaximoHistoricos As Integer, ByVal Opcoes As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            If (Me.ConsumidorHistoricoObterListaHistoricosExOperationCompleted Is Nothing) Then
                Me.ConsumidorHistoricoObterListaHistoricosExOperationCompleted = AddressOf Me.OnConsumidorHistoricoObterListaHistoricosExOperationCompleted
            End If
            ' The four string filters must stay in positions six to nine and Opcoes in eleventh
            ' place, matching the blocking call, or the service would read one filter's text as
            ' another.
            Me.InvokeAsync("ConsumidorHistoricoObterListaHistoricosEx", New Object() {NS, Usuario, PWD, Origem, CodPaciente, FiltrarFormatos, FiltrarAtributos, FiltrarValor, CamposAdicionais, MaximoHistoricos, Opcoes, TipoResultado, TimeOut}, Me.ConsumidorHistoricoObterListaHistoricosExOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Handler for the filtered list call; it builds the args only when the event has
        ''' subscribers.
        ''' </summary>
        Private Sub OnConsumidorHistoricoObterListaHistoricosExOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsumidorHistoricoObterListaHistoricosExCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsumidorHistoricoObterListaHistoricosExCompleted(Me, New ConsumidorHistoricoObterListaHistoricosExCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.servicos.example/ConsumidorHistoricoObterHistorico", RequestNamespace:="http://www.servicos.example/", ResponseNamespace:="http://www.servicos.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorHistoricoObterHistorico(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal DataHistorico As String, ByVal PosicaoHistoricoDia As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' DataHistorico travels as a string, so no date conversion happens here and the caller
            ' must already produce the text the service expects; PosicaoHistoricoDia follows it as
            ' a plain integer.
            Dim results() As Object = Me.Invoke("ConsumidorHistoricoObterHistorico", New Object() {NS, Usuario, PWD, Origem, CodPaciente, DataHistorico, PosicaoHistoricoDia, TipoResultado, TimeOut})
            Return CType(results(0),ClasseResultado)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ConsumidorHistoricoObterHistoricoAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal DataHistorico As String, ByVal PosicaoHistoricoDia As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            ' Forwards the nine values with a Nothing user state.
            Me.ConsumidorHistoricoObterHistoricoAsync(NS, Usuario, PWD, Origem, CodPaciente, DataHistorico, PosicaoHistoricoDia, TipoResultado, TimeOut, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ConsumidorHistoricoObterHistoricoAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal DataHistorico As String, ByVal PosicaoHistoricoDia As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            If (Me.ConsumidorHistoricoObterHistoricoOperationCompleted Is Nothing) Then
                Me.ConsumidorHistoricoObterHistoricoOperationCompleted = AddressOf Me.OnConsumidorHistoricoObterHistoricoOperationCompleted
            End If
            ' Same nine-value array as the blocking call, so both paths send identical requests.
            Me.InvokeAsync("ConsumidorHistoricoObterHistorico", New Object() {NS, Usuario, PWD, Origem, CodPaciente, DataHistorico, PosicaoHistoricoDia, TipoResultado, TimeOut}, Me.ConsumidorHistoricoObterHistoricoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises ConsumidorHistoricoObterHistoricoCompleted with the copied outcome when a handler
        ''' is attached.
        ''' </summary>
        Private Sub OnConsumidorHistoricoObterHistoricoOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsumidorHistoricoObterHistoricoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsumidorHistoricoObterHistoricoCompleted(Me, New ConsumidorHistoricoObterHistoricoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.servicos.example/ConsumidorHistoricoObterHistoricoFormatadoEx", RequestNamespace:="http://www.servicos.example/", ResponseNamespace:="http://www.servicos.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorHistoricoObterHistoricoFormatadoEx(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal DataHistorico As String, ByVal PosicaoHistoricoDia As Integer, ByVal Opcoes As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' Differs from ConsumidorHistoricoObterHistorico only by Opcoes, placed between
            ' PosicaoHistoricoDia and TipoResultado; that slot must keep its place because the
            ' array is bound by position.
            Dim results() As Object = Me.Invoke("ConsumidorHistoricoObterHistoricoFormatadoEx", New Object() {NS, Usuario, PWD, Origem, CodPaciente, DataHistorico, PosicaoHistoricoDia, Opcoes, TipoResultado, TimeOut})
            Return CType(results(0),ClasseResultado)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ConsumidorHistoricoObterHistoricoFormatadoExAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal DataHistorico As String, ByVal PosicaoHistoricoDia As Integer, ByVal Opcoes As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            ' Forwards the ten values and a Nothing user state to the full overload.
            Me.ConsumidorHistoricoObterHistoricoFormatadoExAsync(NS, Usuario, PWD, Origem, CodPaciente, DataHistorico, PosicaoHistoricoDia, Opcoes, TipoResultado, TimeOut, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ConsumidorHistoricoObterHistoricoFormatadoExAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal DataHistorico As String, ByVal PosicaoHistoricoDia As Integer, ByVal Opcoes As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            If (Me.ConsumidorHistoricoObterHistoricoFormatadoExOperationCompleted Is Nothing) Then
                Me.ConsumidorHistoricoObterHistoricoFormatadoExOperationCompleted = AddressOf Me.OnConsumidorHistoricoObterHistoricoFormatadoExOperationCompleted
            End If
            ' Reuses the ten-value layout of the blocking call for the asynchronous request.
            Me.InvokeAsync("ConsumidorHistoricoObterHistoricoFormatadoEx", New Object() {NS, Usuario, PWD, Origem, CodPaciente, DataHistorico, PosicaoHistoricoDia, Opcoes, TipoResultado, TimeOut}, Me.ConsumidorHistoricoObterHistoricoFormatadoExOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for the formatted read; same copy of Results, Error, Cancelled and
        ''' UserState as the other handlers.
        ''' </summary>
        Private Sub OnConsumidorHistoricoObterHistoricoFormatadoExOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsumidorHistoricoObterHistoricoFormatadoExCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsumidorHistoricoObterHistoricoFormatadoExCompleted(Me, New ConsumidorHistoricoObterHistoricoFormatadoExCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.servicos.example/ConsumidorHistoricoObterHistoricoFormatadoComPosicoes", RequestNamespace:="http://www.servicos.example/", ResponseNamespace:="http://www.servicos.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorHistoricoObterHistoricoFormatadoComPosicoes(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal DataHistorico As String, ByVal PosicaoHistoricoDia As Integer, ByVal Opcoes As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' Takes the same ten parameters as the FormatadoEx call but is sent under its own
            ' SOAPAction and wrapper element name, so the service handles it as a distinct
            ' operation.
            Dim results() As Object = Me.Invoke("ConsumidorHistoricoObterHistoricoFormatadoComPosicoes", New Object() {NS, Usuario, PWD, Origem, CodPaciente, DataHistorico, PosicaoHistoricoDia, Opcoes, TipoResultado, TimeOut})
            ' Blocks the calling thread until the reply or a fault arrives, then returns the
            ' object in slot 0.
            Return CType(results(0),ClasseResultado)
        End Function
        
    End Class
    
End Namespace
