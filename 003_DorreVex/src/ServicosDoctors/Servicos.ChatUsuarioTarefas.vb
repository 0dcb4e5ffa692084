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
        ''' Completion callback for the background cache-removal call. It only repackages the
        ''' generic invoke arguments into the typed arguments for the event.
        ''' </summary>
        Private Sub OnCalroliaApiCacheEliminaClienteOperationCompleted(ByVal arg As Object)
            ' If nothing is subscribed to the completed event, the outcome is dropped here,
            ' including any error. A background call whose failure matters needs a handler
            ' attached before the call starts.
            If (Not (Me.CalroliaApiCacheEliminaClienteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState pass through unchanged. A handler must
                ' check Error and Cancelled before relying on Results.
                RaiseEvent CalroliaApiCacheEliminaClienteCompleted(Me, New CalroliaApiCacheEliminaClienteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The action URI and both namespaces are sent with every request and must match what the
        ''' service declares for this operation. With Wrapped parameters, each argument becomes a
        ''' child element named after its parameter, so renaming a parameter changes the XML the
        ''' server receives.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.servicos.example/CalroliaApiCacheAlteraStatusCliente", RequestNamespace:="http://www.servicos.example/", ResponseNamespace:="http://www.servicos.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CalroliaApiCacheAlteraStatusCliente(ByVal key As String, ByVal ns As String, ByVal StatusDesc As String) As ClasseResultado
            ' The string passed to Invoke must equal this method's own name, because the protocol
            ' finds the method's attributes and parameter list by that name. The array must list
            ' the arguments in their declared order.
            Dim results() As Object = Me.Invoke("CalroliaApiCacheAlteraStatusCliente", New Object() {key, ns, StatusDesc})
            ' The return value is element 0 of the results. An absent or empty response element
            ' yields Nothing, so callers must allow for it.
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Short overload that passes no userState. Completions of this operation then carry
        ''' nothing that tells them apart.
        ''' </summary>
        Public Overloads Sub CalroliaApiCacheAlteraStatusClienteAsync(ByVal key As String, ByVal ns As String, ByVal StatusDesc As String)
            Me.CalroliaApiCacheAlteraStatusClienteAsync(key, ns, StatusDesc, Nothing)
        End Sub
        
        ''' <summary>
        ''' A non-null userState is handed back in the completed event. CancelAsync also uses it as
        ''' the key to find this call, so two pending calls should not share one.
        ''' </summary>
        Public Overloads Sub CalroliaApiCacheAlteraStatusClienteAsync(ByVal key As String, ByVal ns As String, ByVal StatusDesc As String, ByVal userState As Object)
            ' The callback delegate is created on first use and kept in a field, so every later
            ' call of this operation reuses the same instance.
            If (Me.CalroliaApiCacheAlteraStatusClienteOperationCompleted Is Nothing) Then
                Me.CalroliaApiCacheAlteraStatusClienteOperationCompleted = AddressOf Me.OnCalroliaApiCacheAlteraStatusClienteOperationCompleted
            End If
            ' Returns at once. The completed event is raised through the synchronization context
            ' captured when the call starts, so a call started on the Windows Forms UI thread
            ' completes on that thread.
            Me.InvokeAsync("CalroliaApiCacheAlteraStatusCliente", New Object() {key, ns, StatusDesc}, Me.CalroliaApiCacheAlteraStatusClienteOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Same dispatch rule as the other completion callbacks: with no subscriber, the outcome
        ''' and any error are discarded.
        ''' </summary>
        Private Sub OnCalroliaApiCacheAlteraStatusClienteOperationCompleted(ByVal arg As Object)
            If (Not (Me.CalroliaApiCacheAlteraStatusClienteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CalroliaApiCacheAlteraStatusClienteCompleted(Me, New CalroliaApiCacheAlteraStatusClienteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' TimeOut is only a value sent to the service. How long this client waits for the reply is
        ''' governed by the protocol's own Timeout property, which is 100,000 ms unless it is set.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.servicos.example/ConsumidorChatObterListaUsuarios", RequestNamespace:="http://www.servicos.example/", ResponseNamespace:="http://www.servicos.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorChatObterListaUsuarios(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal IdUsuario As Long, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' The eight arguments keep the declared order. IdUsuario goes out as a Long, and
            ' TipoResultado and TimeOut as Integers.
            Dim results() As Object = Me.Invoke("ConsumidorChatObterListaUsuarios", New Object() {ApiKeyV2, NS, Usuario, Origem, IdUsuario, ExtraInfos, TipoResultado, TimeOut})
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Forwards with userState Nothing; see the rule on the userState overload.
        ''' </summary>
        Public Overloads Sub ConsumidorChatObterListaUsuariosAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal IdUsuario As Long, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            Me.ConsumidorChatObterListaUsuariosAsync(ApiKeyV2, NS, Usuario, Origem, IdUsuario, ExtraInfos, TipoResultado, TimeOut, Nothing)
        End Sub
        
        ''' <summary>
        ''' Same lazy delegate setup and userState rule as the cache-status operation.
        ''' </summary>
        Public Overloads Sub ConsumidorChatObterListaUsuariosAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal IdUsuario As Long, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            If (Me.ConsumidorChatObterListaUsuariosOperationCompleted Is Nothing) Then
                Me.ConsumidorChatObterListaUsuariosOperationCompleted = AddressOf Me.OnConsumidorChatObterListaUsuariosOperationCompleted
            End If
            Me.InvokeAsync("ConsumidorChatObterListaUsuarios", New Object() {ApiKeyV2, NS, Usuario, Origem, IdUsuario, ExtraInfos, TipoResultado, TimeOut}, Me.ConsumidorChatObterListaUsuariosOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsumidorChatObterListaUsuariosOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsumidorChatObterListaUsuariosCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsumidorChatObterListaUsuariosCompleted(Me, New ConsumidorChatObterListaUsuariosCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes the same eight parameters as the user-list operation, in the same order. Only the
        ''' action name and the completed event differ.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.servicos.example/ConsumidorChatObterConversas", RequestNamespace:="http://www.servicos.example/", ResponseNamespace:="http://www.servicos.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorChatObterConversas(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal IdUsuario As Long, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            Dim results() As Object = Me.Invoke("ConsumidorChatObterConversas", New Object() {ApiKeyV2, NS, Usuario, Origem, IdUsuario, ExtraInfos, TipoResultado, TimeOut})
            Return CType(results(0),ClasseResultado)
        End Function
        
        Public Overloads Sub ConsumidorChatObterConversasAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal IdUsuario As Long, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            Me.ConsumidorChatObterConversasAsync(ApiKeyV2, NS, Usuario, Origem, IdUsuario, ExtraInfos, TipoResultado, TimeOut, Nothing)
        End Sub
        
        Public Overloads Sub ConsumidorChatObterConversasAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal IdUsuario As Long, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            If (Me.ConsumidorChatObterConversasOperationCompleted Is Nothing) Then
                Me.ConsumidorChatObterConversasOperationCompleted = AddressOf Me.OnConsumidorChatObterConversasOperationCompleted
            End If
            Me.InvokeAsync("ConsumidorChatObterConversas", New Object() {ApiKeyV2, NS, Usuario, Origem, IdUsuario, ExtraInfos, TipoResultado, TimeOut}, Me.ConsumidorChatObterConversasOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsumidorChatObterConversasOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsumidorChatObterConversasCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsumidorChatObterConversasCompleted(Me, New ConsumidorChatObterConversasCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Adds idConversa as a Long between IdUsuario and ExtraInfos. Its place in the argument
        ''' array must stay there.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.servicos.example/ConsumidorChatObterMensagensConversas", RequestNamespace:="http://www.servicos.example/", ResponseNamespace:="http://www.servicos.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorChatObterMensagensConversas(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal IdUsuario As Long, ByVal idConversa As Long, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            Dim results() As Object = Me.Invoke("ConsumidorChatObterMensagensConversas", New Object() {ApiKeyV2, NS, Usuario, Origem, IdUsuario, idConversa, ExtraInfos, TipoResultado, TimeOut})
            Return CType(results(0),ClasseResultado)
        End Function
        
        Public Overloads Sub ConsumidorChatObterMensagensConversasAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal IdUsuario As Long, ByVal idConversa As Long, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            Me.ConsumidorChatObterMensagensConversasAsync(ApiKeyV2, NS, Usuario, Origem, IdUsuario, idConversa, ExtraInfos, TipoResultado, TimeOut, Nothing)
        End Sub
        
        Public Overloads Sub ConsumidorChatObterMensagensConversasAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal IdUsuario As Long, ByVal idConversa As Long, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            If (Me.ConsumidorChatObterMensagensConversasOperationCompleted Is Nothing) Then
                Me.ConsumidorChatObterMensagensConversasOperationCompleted = AddressOf Me.OnConsumidorChatObterMensagensConversasOperationCompleted
            End If
            Me.InvokeAsync("ConsumidorChatObterMensagensConversas", New Object() {ApiKeyV2, NS, Usuario, Origem, IdUsuario, idConversa, ExtraInfos, TipoResultado, TimeOut}, Me.ConsumidorChatObterMensagensConversasOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsumidorChatObterMensagensConversasOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsumidorChatObterMensagensConversasCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsumidorChatObterMensagensConversasCompleted(Me, New ConsumidorChatObterMensagensConversasCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' idConversas is a single String, unlike the Long idConversa of the previous operation.
        ''' Its content is passed through as given.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.servicos.example/ConsumidorChatObterMensagensNLidasConversas", RequestNamespace:="http://www.servicos.example/", ResponseNamespace:="http://www.servicos.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorChatObterMensagensNLidasConversas(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal IdUsuario As Long, ByVal idConversas As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            Dim results() As Object = Me.Invoke("ConsumidorChatObterMensagensNLidasConversas", New Object() {ApiKeyV2, NS, Usuario, Origem, IdUsuario, idConversas, ExtraInfos, TipoResultado, TimeOut})
            Return CType(results(0),ClasseResultado)
        End Function
        
        Public Overloads Sub ConsumidorChatObterMensagensNLidasConversasAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal IdUsuario As Long, ByVal idConversas As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            Me.ConsumidorChatObterMensagensNLidasConversasAsync(ApiKeyV2, NS, Usuario, Origem, IdUsuario, idConversas, ExtraInfos, TipoResultado, TimeOut, Nothing)
        End Sub
        
        Public Overloads Sub ConsumidorChatObterMensagensNLidasConversasAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal IdUsuario As Long, ByVal idConversas As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            If (Me.ConsumidorChatObterMensagensNLidasConversasOperationCompleted Is Nothing) Then
                Me.ConsumidorChatObterMensagensNLidasConversasOperationCompleted = AddressOf Me.OnConsumidorChatObterMensagensNLidasConversasOperationCompleted
            End If
            Me.InvokeAsync("ConsumidorChatObterMensagensNLidasConversas", New Object() {ApiKeyV2, NS, Usuario, Origem, IdUsuario, idConversas, ExtraInfos, TipoResultado, TimeOut}, Me.ConsumidorChatObterMensagensNLidasConversasOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsumidorChatObterMensagensNLidasConversasOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsumidorChatObterMensagensNLidasConversasCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsumidorChatObterMensagensNLidasConversasCompleted(Me, New ConsumidorChatObterMensagensNLidasConversasCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' NS and PWD travel as plain elements of the request body on every call in this group.
        ''' Whatever protects them in transit depends on the transport of the service Url.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.servicos.example/UsuarioEfetuarLogin", RequestNamespace:="http://www.servicos.example/", ResponseNamespace:="http://www.servicos.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UsuarioEfetuarLogin(ByVal NS As String, ByVal PWD As String, ByVal VersaoDorreVex As String, ByVal Informacoes As String) As ClasseCliente
            ' Returns a ClasseCliente rather than a ClasseResultado. A Nothing result is possible
            ' when the response element is empty.
            Dim results() As Object = Me.Invoke("UsuarioEfetuarLogin", New Object() {NS, PWD, VersaoDorreVex, Informacoes})
            Return CType(results(0),ClasseCliente)
        End Function
        
        Public Overloads Sub UsuarioEfetuarLoginAsync(ByVal NS As String, ByVal PWD As String, ByVal VersaoDorreVex As String, ByVal Informacoes As String)
            Me.UsuarioEfetuarLoginAsync(NS, PWD, VersaoDorreVex, Informacoes, Nothing)
        End Sub
        
        Public Overloads Sub UsuarioEfetuarLoginAsync(ByVal NS As String, ByVal PWD As String, ByVal VersaoDorreVex As String, ByVal Informacoes As String, ByVal userState As Object)
            If (Me.UsuarioEfetuarLoginOperationCompleted Is Nothing) Then
                Me.UsuarioEfetuarLoginOperationCompleted = AddressOf Me.OnUsuarioEfetuarLoginOperationCompleted
            End If
            ' The four arguments follow the declared order NS, PWD, VersaoDorreVex, Informacoes.
            Me.InvokeAsync("UsuarioEfetuarLogin", New Object() {NS, PWD, VersaoDorreVex, Informacoes}, Me.UsuarioEfetuarLoginOperationCompleted, userState)
        End Sub
        
        Private Sub OnUsuarioEfetuarLoginOperationCompleted(ByVal arg As Object)
            If (Not (Me.UsuarioEfetuarLoginCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UsuarioEfetuarLoginCompleted(Me, New UsuarioEfetuarLoginCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Cliente is serialized into the request. The ClasseCliente returned is a new object built
        ''' from the response, so any change the service makes is seen only in the return value,
        ''' never in the argument passed in.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.servicos.example/UsuarioEfetuarLoginEx", RequestNamespace:="http://www.servicos.example/", ResponseNamespace:="http://www.servicos.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UsuarioEfetuarLoginEx(ByVal NS As String, ByVal PWD As String, ByVal VersaoDorreVex As String, ByVal Informacoes As String, ByVal Cliente As ClasseCliente) As ClasseCliente
            ' Cliente goes last in the array, matching its declared position.
            Dim results() As Object = Me.Invoke("UsuarioEfetuarLoginEx", New Object() {NS, PWD, VersaoDorreVex, Informacoes, Cliente})
            Return CType(results(0),ClasseCliente)
        End Function
        
        Public Overloads Sub UsuarioEfetuarLoginExAsync(ByVal NS As String, ByVal PWD As String, ByVal VersaoDorreVex As String, ByVal Informacoes As String, ByVal Cliente As ClasseCliente)
            Me.UsuarioEfetuarLoginExAsync(NS, PWD, VersaoDorreVex, Informacoes, Cliente, Nothing)
        End Sub
        
        Public Overloads Sub UsuarioEfetuarLoginExAsync(ByVal NS As String, ByVal PWD As String, ByVal VersaoDorreVex As String, ByVal Informacoes As String, ByVal Cliente As ClasseCliente, ByVal userState As Object)
            If (Me.UsuarioEfetuarLoginExOperationCompleted Is Nothing) Then
                Me.UsuarioEfetuarLoginExOperationCompleted = AddressOf Me.OnUsuarioEfetuarLoginExOperationCompleted
            End If
            Me.InvokeAsync("UsuarioEfetuarLoginEx", New Object() {NS, PWD, VersaoDorreVex, Informacoes, Cliente}, Me.UsuarioEfetuarLoginExOperationCompleted, userState)
        End Sub
        
        Private Sub OnUsuarioEfetuarLoginExOperationCompleted(ByVal arg As Object)
            If (Not (Me.UsuarioEfetuarLoginExCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UsuarioEfetuarLoginExCompleted(Me, New UsuarioEfetuarLoginExCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Returns an array, not a single task; each element is deserialized independently.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.servicos.example/UsuarioObterListaTarefas", RequestNamespace:="http://www.servicos.example/", ResponseNamespace:="http://www.servicos.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UsuarioObterListaTarefas(ByVal NS As String, ByVal PWD As String, ByVal Informacoes As String) As ClasseTarefa()
            Dim results() As Object = Me.Invoke("UsuarioObterListaTarefas", New Object() {NS, PWD, Informacoes})
            ' An absent list element gives Nothing, while an empty one gives a zero-length array.
            ' Callers must handle both.
            Return CType(results(0),ClasseTarefa())
        End Function
        
        Public Overloads Sub UsuarioObterListaTarefasAsync(ByVal NS As String, ByVal PWD As String, ByVal Informacoes As String)
            Me.UsuarioObterListaTarefasAsync(NS, PWD, Informacoes, Nothing)
        End Sub
        
        Public Overloads Sub UsuarioObterListaTarefasAsync(ByVal NS As String, ByVal PWD As String, ByVal Informacoes As String, ByVal userState As Object)
            If (Me.UsuarioObterListaTarefasOperationCompleted Is Nothing) Then
                Me.UsuarioObterListaTarefasOperationCompleted = AddressOf Me.OnUsuarioObterListaTarefasOperationCompleted
            End If
            Me.InvokeAsync("UsuarioObterListaTarefas", New Object() {NS, PWD, Informacoes}, Me.UsuarioObterListaTarefasOperationCompleted, userState)
        End Sub
        
        Private Sub OnUsuarioObterListaTarefasOperationCompleted(ByVal arg As Object)
            If (Not (Me.UsuarioObterListaTarefasCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UsuarioObterListaTarefasCompleted(Me, New UsuarioObterListaTarefasCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' StatusTarefa is sent as an Integer, and the service decides how to read it.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.servicos.example/UsuarioObterProximaTarefa", RequestNamespace:="http://www.servicos.example/", ResponseNamespace:="http://www.servicos.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UsuarioObterProximaTarefa(ByVal NS As String, ByVal PWD As String, ByVal StatusTarefa As Integer, ByVal Informacoes As String) As ClasseTarefa
            Dim results() As Object = Me.Invoke("UsuarioObterProximaTarefa", New Object() {NS, PWD, StatusTarefa, Informacoes})
            ' Nothing when the response carries no task element.
            Return CType(results(0),ClasseTarefa)
        End Function
        
        Public Overloads Sub UsuarioObterProximaTarefaAsync(ByVal NS As String, ByVal PWD As String, ByVal StatusTarefa As Integer, ByVal Informacoes As String)
            Me.UsuarioObterProximaTarefaAsync(NS, PWD, StatusTarefa, Informacoes, Nothing)
        End Sub
        
        Public Overloads Sub UsuarioObterProximaTarefaAsync(ByVal NS As String, ByVal PWD As String, ByVal StatusTarefa As Integer, ByVal Informacoes As String, ByVal userState As Object)
            If (Me.UsuarioObterProximaTarefaOperationCompleted Is Nothing) Then
                Me.UsuarioObterProximaTarefaOperationCompleted = AddressOf Me.OnUsuarioObterProximaTarefaOperationCompleted
            End If
            Me.InvokeAsync("UsuarioObterProximaTarefa", New Object() {NS, PWD, StatusTarefa, Informacoes}, Me.UsuarioObterProximaTarefaOperationCompleted, userState)
        End Sub
        
        Private Sub OnUsuarioObterProximaTarefaOperationCompleted(ByVal arg As Object)
            If (Not (Me.UsuarioObterProximaTarefaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UsuarioObterProximaTarefaCompleted(Me, New UsuarioObterProximaTarefaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Although this is a Sub, Invoke still waits for the response. It throws on a SOAP fault
        ''' or a transport error; only the return value is absent.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.servicos.example/UsuarioEnviarResultadoTarefaString", RequestNamespace:="http://www.servicos.example/", ResponseNamespace:="http://www.servicos.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub UsuarioEnviarResultadoTarefaString(ByVal NS As String, ByVal PWD As String, ByVal Protocolo As Integer, ByVal Status As Integer, ByVal Resultado As String)
            ' The result of Invoke is discarded because the operation declares no return value.
            Me.Invoke("UsuarioEnviarResultadoTarefaString", New Object() {NS, PWD, Protocolo, Status, Resultado})
        End Sub
        
        Public Overloads Sub UsuarioEnviarResultadoTarefaStringAsync(ByVal NS As String, ByVal PWD As String, ByVal Protocolo As Integer, ByVal Status As Integer, ByVal Resultado As String)
            Me.UsuarioEnviarResultadoTarefaStringAsync(NS, PWD, Protocolo, Status, Resultado, Nothing)
        End Sub
        
        Public Overloads Sub UsuarioEnviarResultadoTarefaStringAsync(ByVal NS As String, ByVal PWD As String, ByVal Protocolo As Integer, ByVal Status As Integer, ByVal Resultado As String, ByVal userState As Object)
            If (Me.UsuarioEnviarResultadoTarefaStringOperationCompleted Is Nothing) Then
                Me.UsuarioEnviarResultadoTarefaStringOperationCompleted = AddressOf Me.OnUsuarioEnviarResultadoTarefaStringOperationCompleted
            End If
            Me.InvokeAsync("UsuarioEnviarResultadoTarefaString", New Object() {NS, PWD, Protocolo, Status, Resultado}, Me.UsuarioEnviarResultadoTarefaStringOperationCompleted, userState)
        End Sub
        
        Private Sub OnUsuarioEnviarResultadoTarefaStringOperationCompleted(ByVal arg As Object)
            If (Not (Me.UsuarioEnviarResultadoTarefaStringCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Operations with no return value complete with plain AsyncCompletedEventArgs,
                ' which carry no Results.
                RaiseEvent UsuarioEnviarResultadoTarefaStringCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends the same request as UsuarioEnviarResultadoTarefaString, but the service answers
        ''' with an Integer.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.servicos.example/UsuarioEnviarResultadoTarefaStringEx", RequestNamespace:="http://www.servicos.example/", ResponseNamespace:="http://www.servicos.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UsuarioEnviarResultadoTarefaStringEx(ByVal NS As String, ByVal PWD As String, ByVal Protocolo As Integer, ByVal Status As Integer, ByVal Resultado As String) As Integer
            Dim results() As Object = Me.Invoke("UsuarioEnviarResultadoTarefaStringEx", New Object() {NS, PWD, Protocolo, Status, Resultado})
            ' In Visual Basic, CType of Nothing to Integer gives 0. A missing return element
            ' therefore reads as 0 and cannot be told apart from a real 0.
            Return CType(results(0),Integer)
        End Function
        
        Public Overloads Sub UsuarioEnviarResultadoTarefaStringExAsync(ByVal NS As String, ByVal PWD As String, ByVal Protocolo As Integer, ByVal Status As Integer, ByVal Resultado As String)
            Me.UsuarioEnviarResultadoTarefaStringExAsync(NS, PWD, Protocolo, Status, Resultado, Nothing)
        End Sub
        
        Public Overloads Sub UsuarioEnviarResultadoTarefaStringExAsync(ByVal NS As String, ByVal PWD As String, ByVal Protocolo As Integer, ByVal Status As Integer, ByVal Resultado As String, ByVal userState As Object)
            If (Me.UsuarioEnviarResultadoTarefaStringExOperationCompleted Is Nothing) Then
                Me.UsuarioEnviarResultadoTarefaStringExOperationCompleted = AddressOf Me.OnUsuarioEnviarResultadoTarefaStringExOperationCompleted
            End If
            Me.InvokeAsync("UsuarioEnviarResultadoTarefaStringEx", New Object() {NS, PWD, Protocolo, Status, Resultado}, Me.UsuarioEnviarResultadoTarefaStringExOperationCompleted, userState)
        End Sub
        
        Private Sub OnUsuarioEnviarResultadoTarefaStringExOperationCompleted(ByVal arg As Object)
            If (Not (Me.UsuarioEnviarResultadoTarefaStringExCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The typed arguments carry the Integer reply in Results. When Error is set,
                ' Results holds no usable value.
                RaiseEvent UsuarioEnviarResultadoTarefaStringExCompleted(Me, New UsuarioEnviarResultadoTarefaStringExCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The bytes travel as Base64 text, so the payload grows by about a third: 3,000 bytes
        ''' become 4,000 characters.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.servicos.example/UsuarioEnviarResultadoTarefaByteArray", RequestNamespace:="http://www.servicos.example/", ResponseNamespace:="http://www.servicos.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub UsuarioEnviarResultadoTarefaByteArray(ByVal NS As String, ByVal PWD As String, ByVal Protocolo As Integer, ByVal Status As Integer, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal Resultado() As Byte)
            ' The byte array is passed as one element of the argument array, in the fifth
            ' position.
            Me.Invoke("UsuarioEnviarResultadoTarefaByteArray", New Object() {NS, PWD, Protocolo, Status, Resultado})
        End Sub
        
        Public Overloads Sub UsuarioEnviarResultadoTarefaByteArrayAsync(ByVal NS As String, ByVal PWD As String, ByVal Protocolo As Integer, ByVal Status As Integer, ByVal Resultado() As Byte)
            Me.UsuarioEnviarResultadoTarefaByteArrayAsync(NS, PWD, Protocolo, Status, Resultado, Nothing)
        End Sub
        
        Public Overloads Sub UsuarioEnviarResultadoTarefaByteArrayAsync(ByVal NS As String, ByVal PWD As String, ByVal Protocolo As Integer, ByVal Status As Integer, ByVal Resultado() As Byte, ByVal userState As Object)
            If (Me.UsuarioEnviarResultadoTarefaByteArrayOperationCompleted Is Nothing) Then
                Me.UsuarioEnviarResultadoTarefaByteArrayOperationCompleted = AddressOf Me.OnUsuarioEnviarResultadoTarefaByteArrayOperationCompleted
            End If
            Me.InvokeAsync("UsuarioEnviarResultadoTarefaByteArray", New Object() {NS, PWD, Protocolo, Status, Resultado}, Me.UsuarioEnviarResultadoTarefaByteArrayOperationCompleted, userState)
        End Sub
        
        Private Sub OnUsuarioEnviarResultadoTarefaByteArrayOperationCompleted(ByVal arg As Object)
            If (Not (Me.UsuarioEnviarResultadoTarefaByteArrayCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' No return value, so the handler gets plain AsyncCompletedEventArgs with only
                ' Error, Cancelled and UserState.
                RaiseEvent UsuarioEnviarResultadoTarefaByteArrayCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Like the ByteArray operation, but TipoResultado is inserted before the bytes. The
        ''' argument array at the next Invoke must keep that order.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.servicos.example/UsuarioEnviarResultadoTarefa", RequestNamespace:="http://www.servicos.example/", ResponseNamespace:="http://www.servicos.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub UsuarioEnviarResultadoTarefa(ByVal NS As String, ByVal PWD As String, ByVal Protocolo As Integer, ByVal Status As Integer, ByVal TipoResultado As Integer, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal Resultado() As Byte)
            ' Six arguments: TipoResultado sits fifth and Resultado sixth, matching the declared
            ' parameters.
            Me.Invoke("UsuarioEnviarResultadoTarefa", New Object() {NS, PWD, Protocolo, Status, TipoResultado, Resultado})
        End Sub
        
        ''' <summary>
        ''' Short overload that forwards with userState Nothing.
        ''' </summary>
        Public Overloads Sub UsuarioEnviarResultadoTarefaAsync(ByVal NS As String, ByVal PWD As String, ByVal Protocolo As Integer, ByVal Status As Integer, ByVal TipoResultado As Integer, ByVal Resultado() As Byte)
            ' With no userState, a completion of this operation cannot be matched to the call that
            ' started it.
            Me.UsuarioEnviarResultadoTarefaAsync(NS, PWD, Protocolo, Status, TipoResultado, Resultado, Nothing)
        End Sub
        
    End Class
    
End Namespace
