' A client-side SOAP proxy that sends named operations to a remote web service and turns each
' reply back into a typed value. Every operation has the same shape. A blocking method passes its
' arguments in order to Invoke and casts the first result. An async overload without userState
' forwards Nothing. The async overload with userState stores a completion delegate in a field the
' first time and calls InvokeAsync. A private handler then turns the InvokeCompletedEventArgs into
' a typed event. The name string given to Invoke or InvokeAsync must equal an attributed method
' name in this class, because the base class finds the SOAP metadata by that name.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Xml.Serialization
Namespace ServicosDoctors
Partial Public Class Servicos
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

    ''' <summary>
    ''' Completion callback for the asynchronous ServidorEliminarTarefa call. It builds a plain
    ''' AsyncCompletedEventArgs with only the error, the cancel flag and the user state, so
    ''' subscribers get no result value from it.
    ''' </summary>
    Private Sub OnServidorEliminarTarefaOperationCompleted(ByVal arg As Object)
        ' ServidorEliminarTarefaCompletedEvent is the hidden delegate field that VB creates for
        ' the event. When no handler is attached it is Nothing, and the completion is dropped
        ' without building any event arguments.
        If (Not (Me.ServidorEliminarTarefaCompletedEvent) Is Nothing) Then
            ' InvokeAsync hands its callback an InvokeCompletedEventArgs boxed as Object, so this
            ' cast matches what the base class passes for calls started through this proxy.
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' A server fault or transport failure arrives here in Error rather than being thrown.
            ' Handlers must check Error and Cancelled before they assume the operation ran.
            RaiseEvent ServidorEliminarTarefaCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Wrapped literal document style means the arguments become child elements of one request
    ''' element in the attribute's namespace, and the reply is unwrapped the same way. The parameter
    ''' names PWD and NS are therefore part of the message format, and renaming them changes what
    ''' the server receives.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.fornecedor.example/ServidorEliminarTarefasCliente", RequestNamespace:="http://www.fornecedor.example/", ResponseNamespace:="http://www.fornecedor.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
    Public Function ServidorEliminarTarefasCliente(ByVal PWD As String, ByVal NS As String) As Integer
        ' Invoke blocks until the reply arrives. The values in the array are paired with this
        ' method's parameters by position when the request is serialized, so their order must
        ' match the signature.
        Dim results() As Object = Me.Invoke("ServidorEliminarTarefasCliente", New Object() {PWD, NS})
        ' results(0) holds the unwrapped return value. A SOAP fault never reaches this line,
        ' because Invoke throws first.
        Return CType(results(0), Integer)
    End Function

    ''' <summary>
    ''' This overload passes Nothing as userState, so handlers cannot tell concurrent calls of this
    ''' operation apart by UserState.
    ''' </summary>
    Public Overloads Sub ServidorEliminarTarefasClienteAsync(ByVal PWD As String, ByVal NS As String)
        Me.ServidorEliminarTarefasClienteAsync(PWD, NS, Nothing)
    End Sub

    ''' <summary>
    ''' Use this overload with a distinct userState when several calls may be in flight at once; the
    ''' same object comes back in the completed event's UserState.
    ''' </summary>
    Public Overloads Sub ServidorEliminarTarefasClienteAsync(ByVal PWD As String, ByVal NS As String, ByVal userState As Object)
        ' The callback delegate is created on the first asynchronous call and kept in the field.
        ' Later calls reuse that one instance instead of allocating a new delegate each time.
        If (Me.ServidorEliminarTarefasClienteOperationCompleted Is Nothing) Then
            Me.ServidorEliminarTarefasClienteOperationCompleted = AddressOf Me.OnServidorEliminarTarefasClienteOperationCompleted
        End If
        ' InvokeAsync returns at once. The reply is delivered later through the stored callback,
        ' which the base class posts to the synchronization context that was current when this
        ' call was made.
        Me.InvokeAsync("ServidorEliminarTarefasCliente", New Object() {PWD, NS}, Me.ServidorEliminarTarefasClienteOperationCompleted, userState)
    End Sub

    ''' <summary>
    ''' Unlike the ServidorEliminarTarefa handler, this one passes invokeArgs.Results into its own
    ''' argument class, so subscribers can reach the Integer the server returned.
    ''' </summary>
    Private Sub OnServidorEliminarTarefasClienteOperationCompleted(ByVal arg As Object)
        If (Not (Me.ServidorEliminarTarefasClienteCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' Results is the same object array that the blocking method reads; the argument class
            ' receives the whole array together with the error, the cancel flag and the state.
            RaiseEvent ServidorEliminarTarefasClienteCompleted(Me, New ServidorEliminarTarefasClienteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' This operation sends only PWD, while the per-client deletion also sends NS, so its request
    ''' element has a single child.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.fornecedor.example/ServidorEliminarTarefasAntigas", RequestNamespace:="http://www.fornecedor.example/", ResponseNamespace:="http://www.fornecedor.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
    Public Function ServidorEliminarTarefasAntigas(ByVal PWD As String) As Integer
        Dim results() As Object = Me.Invoke("ServidorEliminarTarefasAntigas", New Object() {PWD})
        ' The server's return element is cast to Integer, as in ServidorEliminarTarefasCliente.
        Return CType(results(0), Integer)
    End Function

    ''' <summary>
    ''' This overload forwards Nothing as userState and ends up sharing the stored callback with the
    ''' overload below.
    ''' </summary>
    Public Overloads Sub ServidorEliminarTarefasAntigasAsync(ByVal PWD As String)
        Me.ServidorEliminarTarefasAntigasAsync(PWD, Nothing)
    End Sub

    Public Overloads Sub ServidorEliminarTarefasAntigasAsync(ByVal PWD As String, ByVal userState As Object)
        ' This is the same lazy setup as the other operations, but with a field of its own, so
        ' each operation's completions go only to its own handler.
        If (Me.ServidorEliminarTarefasAntigasOperationCompleted Is Nothing) Then
            Me.ServidorEliminarTarefasAntigasOperationCompleted = AddressOf Me.OnServidorEliminarTarefasAntigasOperationCompleted
        End If
        ' The operation name string here and in the blocking method must stay identical. A
        ' mismatch would make the base class look up a different method's SOAP metadata.
        Me.InvokeAsync("ServidorEliminarTarefasAntigas", New Object() {PWD}, Me.ServidorEliminarTarefasAntigasOperationCompleted, userState)
    End Sub

    Private Sub OnServidorEliminarTarefasAntigasOperationCompleted(ByVal arg As Object)
        ' When no subscriber is attached, the result of this call is simply discarded.
        If (Not (Me.ServidorEliminarTarefasAntigasCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' The server's Integer reaches subscribers through the typed argument class, not
            ' through a return value.
            RaiseEvent ServidorEliminarTarefasAntigasCompleted(Me, New ServidorEliminarTarefasAntigasCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' TipoCliente, Ativos and Inativos are sent unchanged as message elements. Any filtering they
    ''' imply happens on the server, not in this proxy.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.fornecedor.example/ServidorObterListaUsuariosAtivos", RequestNamespace:="http://www.fornecedor.example/", ResponseNamespace:="http://www.fornecedor.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
    Public Function ServidorObterListaUsuariosAtivos(ByVal PWD As String, ByVal TipoCliente As Integer, ByVal Ativos As Boolean, ByVal Inativos As Boolean) As ClasseCliente()
        ' For example, ServidorObterListaUsuariosAtivos(pwd, 2, True, False) sends the array {pwd,
        ' 2, True, False}, which is serialized as four child elements in that order.
        Dim results() As Object = Me.Invoke("ServidorObterListaUsuariosAtivos", New Object() {PWD, TipoCliente, Ativos, Inativos})
        ' The serializer has already rebuilt the ClasseCliente array from the reply, so the cast
        ' only narrows Object. If the reply carries no array element, the cast yields Nothing, and
        ' callers must handle that.
        Return CType(results(0), ClasseCliente())
    End Function

    Public Overloads Sub ServidorObterListaUsuariosAtivosAsync(ByVal PWD As String, ByVal TipoCliente As Integer, ByVal Ativos As Boolean, ByVal Inativos As Boolean)
        Me.ServidorObterListaUsuariosAtivosAsync(PWD, TipoCliente, Ativos, Inativos, Nothing)
    End Sub

    ''' <summary>
    ''' The parameter list mirrors the blocking method exactly, plus userState at the end.
    ''' </summary>
    Public Overloads Sub ServidorObterListaUsuariosAtivosAsync(ByVal PWD As String, ByVal TipoCliente As Integer, ByVal Ativos As Boolean, ByVal Inativos As Boolean, ByVal userState As Object)
        If (Me.ServidorObterListaUsuariosAtivosOperationCompleted Is Nothing) Then
            Me.ServidorObterListaUsuariosAtivosOperationCompleted = AddressOf Me.OnServidorObterListaUsuariosAtivosOperationCompleted
        End If
        ' This array must list the values in the same order as the blocking method's array,
        ' because both are matched against the same attributed signature.
        Me.InvokeAsync("ServidorObterListaUsuariosAtivos", New Object() {PWD, TipoCliente, Ativos, Inativos}, Me.ServidorObterListaUsuariosAtivosOperationCompleted, userState)
    End Sub

    Private Sub OnServidorObterListaUsuariosAtivosOperationCompleted(ByVal arg As Object)
        ' The check reads the event's hidden backing field, so attaching a handler after the call
        ' started but before it finished still receives the result.
        If (Not (Me.ServidorObterListaUsuariosAtivosCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' Subscribers receive the ClasseCliente array through the argument class, built from
            ' invokeArgs.Results.
            RaiseEvent ServidorObterListaUsuariosAtivosCompleted(Me, New ServidorObterListaUsuariosAtivosCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' This takes the same four inputs as ServidorObterListaUsuariosAtivos, but it returns a
    ''' DataTable, which the XML serializer rebuilds from the schema and rows carried in the reply.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.fornecedor.example/ServidorObterListaUsuariosAtivosResumo", RequestNamespace:="http://www.fornecedor.example/", ResponseNamespace:="http://www.fornecedor.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
    Public Function ServidorObterListaUsuariosAtivosResumo(ByVal PWD As String, ByVal TipoCliente As Integer, ByVal Ativos As Boolean, ByVal Inativos As Boolean) As System.Data.DataTable
        ' The argument order {PWD, TipoCliente, Ativos, Inativos} matches the list variant above,
        ' so the two calls can be swapped without reshaping the inputs.
        Dim results() As Object = Me.Invoke("ServidorObterListaUsuariosAtivosResumo", New Object() {PWD, TipoCliente, Ativos, Inativos})
        ' The cast returns the DataTable already built by the serializer; the proxy does no
        ' further work on its rows.
        Return CType(results(0), System.Data.DataTable)
    End Function

    Public Overloads Sub ServidorObterListaUsuariosAtivosResumoAsync(ByVal PWD As String, ByVal TipoCliente As Integer, ByVal Ativos As Boolean, ByVal Inativos As Boolean)
        Me.ServidorObterListaUsuariosAtivosResumoAsync(PWD, TipoCliente, Ativos, Inativos, Nothing)
    End Sub

    ''' <summary>
    ''' Starts the DataTable variant without blocking the caller.
    ''' </summary>
    Public Overloads Sub ServidorObterListaUsuariosAtivosResumoAsync(ByVal PWD As String, ByVal TipoCliente As Integer, ByVal Ativos As Boolean, ByVal Inativos As Boolean, ByVal userState As Object)
        If (Me.ServidorObterListaUsuariosAtivosResumoOperationCompleted Is Nothing) Then
            Me.ServidorObterListaUsuariosAtivosResumoOperationCompleted = AddressOf Me.OnServidorObterListaUsuariosAtivosResumoOperationCompleted
        End If
        ' The same four values go out as in the blocking call. Only the delivery of the result
        ' differs.
        Me.InvokeAsync("ServidorObterListaUsuariosAtivosResumo", New Object() {PWD, TipoCliente, Ativos, Inativos}, Me.ServidorObterListaUsuariosAtivosResumoOperationCompleted, userState)
    End Sub

    Private Sub OnServidorObterListaUsuariosAtivosResumoOperationCompleted(ByVal arg As Object)
        If (Not (Me.ServidorObterListaUsuariosAtivosResumoCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' Subscribers get the DataTable inside the argument class rather than as a return
            ' value.
            RaiseEvent ServidorObterListaUsuariosAtivosResumoCompleted(Me, New ServidorObterListaUsuariosAtivosResumoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' This sends only PWD and returns the server's reply as an Integer.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.fornecedor.example/ServidorObtemQuantidadeClientesAtivos", RequestNamespace:="http://www.fornecedor.example/", ResponseNamespace:="http://www.fornecedor.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
    Public Function ServidorObtemQuantidadeClientesAtivos(ByVal PWD As String) As Integer
        Dim results() As Object = Me.Invoke("ServidorObtemQuantidadeClientesAtivos", New Object() {PWD})
        ' The count is taken as-is from the reply; the proxy does not check or adjust it.
        Return CType(results(0), Integer)
    End Function

    Public Overloads Sub ServidorObtemQuantidadeClientesAtivosAsync(ByVal PWD As String)
        Me.ServidorObtemQuantidadeClientesAtivosAsync(PWD, Nothing)
    End Sub

    ''' <summary>
    ''' The single-argument request keeps this async path the simplest of the group.
    ''' </summary>
    Public Overloads Sub ServidorObtemQuantidadeClientesAtivosAsync(ByVal PWD As String, ByVal userState As Object)
        If (Me.ServidorObtemQuantidadeClientesAtivosOperationCompleted Is Nothing) Then
            Me.ServidorObtemQuantidadeClientesAtivosOperationCompleted = AddressOf Me.OnServidorObtemQuantidadeClientesAtivosOperationCompleted
        End If
        ' The array {PWD} matches the blocking method's single parameter.
        Me.InvokeAsync("ServidorObtemQuantidadeClientesAtivos", New Object() {PWD}, Me.ServidorObtemQuantidadeClientesAtivosOperationCompleted, userState)
    End Sub

    Private Sub OnServidorObtemQuantidadeClientesAtivosOperationCompleted(ByVal arg As Object)
        If (Not (Me.ServidorObtemQuantidadeClientesAtivosCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' The Integer count reaches subscribers through the argument class.
            RaiseEvent ServidorObtemQuantidadeClientesAtivosCompleted(Me, New ServidorObtemQuantidadeClientesAtivosCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' This returns ClasseResultado, the same type several later operations use, so the caller gets
    ''' a deserialized object rather than raw XML.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.fornecedor.example/ServidorObterInformacaoClienteWS", RequestNamespace:="http://www.fornecedor.example/", ResponseNamespace:="http://www.fornecedor.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
    Public Function ServidorObterInformacaoClienteWS(ByVal PWD As String, ByVal NS As String) As ClasseResultado
        Dim results() As Object = Me.Invoke("ServidorObterInformacaoClienteWS", New Object() {PWD, NS})
        ' A reply without a result element leaves results(0) as Nothing, and the cast then returns
        ' Nothing.
        Return CType(results(0), ClasseResultado)
    End Function

    Public Overloads Sub ServidorObterInformacaoClienteWSAsync(ByVal PWD As String, ByVal NS As String)
        Me.ServidorObterInformacaoClienteWSAsync(PWD, NS, Nothing)
    End Sub

    ''' <summary>
    ''' The delegate field is specific to this operation and is filled only once.
    ''' </summary>
    Public Overloads Sub ServidorObterInformacaoClienteWSAsync(ByVal PWD As String, ByVal NS As String, ByVal userState As Object)
        If (Me.ServidorObterInformacaoClienteWSOperationCompleted Is Nothing) Then
            Me.ServidorObterInformacaoClienteWSOperationCompleted = AddressOf Me.OnServidorObterInformacaoClienteWSOperationCompleted
        End If
        ' NS follows PWD here, as in the blocking call; swapping them would still compile because
        ' both are String, but the server would see each value under the other element.
        Me.InvokeAsync("ServidorObterInformacaoClienteWS", New Object() {PWD, NS}, Me.ServidorObterInformacaoClienteWSOperationCompleted, userState)
    End Sub

    Private Sub OnServidorObterInformacaoClienteWSOperationCompleted(ByVal arg As Object)
        If (Not (Me.ServidorObterInformacaoClienteWSCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' Subscribers get the ClasseResultado from invokeArgs.Results through the argument
            ' class.
            RaiseEvent ServidorObterInformacaoClienteWSCompleted(Me, New ServidorObterInformacaoClienteWSCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' There are three filter inputs instead of four: no Inativos element exists, so the server
    ''' sees only TipoCliente and Ativos.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.fornecedor.example/ServidorObterListaClientesAtivosJson", RequestNamespace:="http://www.fornecedor.example/", ResponseNamespace:="http://www.fornecedor.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
    Public Function ServidorObterListaClientesAtivosJson(ByVal PWD As String, ByVal TipoCliente As Integer, ByVal Ativos As Boolean) As ClasseResultado
        ' For example, ServidorObterListaClientesAtivosJson(pwd, 1, True) sends {pwd, 1, True} as
        ' three child elements.
        Dim results() As Object = Me.Invoke("ServidorObterListaClientesAtivosJson", New Object() {PWD, TipoCliente, Ativos})
        Return CType(results(0), ClasseResultado)
    End Function

    Public Overloads Sub ServidorObterListaClientesAtivosJsonAsync(ByVal PWD As String, ByVal TipoCliente As Integer, ByVal Ativos As Boolean)
        Me.ServidorObterListaClientesAtivosJsonAsync(PWD, TipoCliente, Ativos, Nothing)
    End Sub

    ''' <summary>
    ''' The three-value parameter list mirrors the blocking method, plus userState.
    ''' </summary>
    Public Overloads Sub ServidorObterListaClientesAtivosJsonAsync(ByVal PWD As String, ByVal TipoCliente As Integer, ByVal Ativos As Boolean, ByVal userState As Object)
        If (Me.ServidorObterListaClientesAtivosJsonOperationCompleted Is Nothing) Then
            Me.ServidorObterListaClientesAtivosJsonOperationCompleted = AddressOf Me.OnServidorObterListaClientesAtivosJsonOperationCompleted
        End If
        ' The array must keep the three values in the blocking method's order.
        Me.InvokeAsync("ServidorObterListaClientesAtivosJson", New Object() {PWD, TipoCliente, Ativos}, Me.ServidorObterListaClientesAtivosJsonOperationCompleted, userState)
    End Sub

    Private Sub OnServidorObterListaClientesAtivosJsonOperationCompleted(ByVal arg As Object)
        If (Not (Me.ServidorObterListaClientesAtivosJsonCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' The ClasseResultado reaches subscribers inside the typed argument class.
            RaiseEvent ServidorObterListaClientesAtivosJsonCompleted(Me, New ServidorObterListaClientesAtivosJsonCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' This takes the same inputs as ServidorObterListaUsuariosAtivos, but it returns a String. The
    ''' proxy does not parse that string, so any structure inside it is left to the caller.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.fornecedor.example/ServidorObterListaUsuariosAtivosEx", RequestNamespace:="http://www.fornecedor.example/", ResponseNamespace:="http://www.fornecedor.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
    Public Function ServidorObterListaUsuariosAtivosEx(ByVal PWD As String, ByVal TipoCliente As Integer, ByVal Ativos As Boolean, ByVal Inativos As Boolean) As String
        Dim results() As Object = Me.Invoke("ServidorObterListaUsuariosAtivosEx", New Object() {PWD, TipoCliente, Ativos, Inativos})
        ' The cast from Object to String does no conversion; it only narrows the deserialized
        ' value.
        Return CType(results(0), String)
    End Function

    Public Overloads Sub ServidorObterListaUsuariosAtivosExAsync(ByVal PWD As String, ByVal TipoCliente As Integer, ByVal Ativos As Boolean, ByVal Inativos As Boolean)
        Me.ServidorObterListaUsuariosAtivosExAsync(PWD, TipoCliente, Ativos, Inativos, Nothing)
    End Sub

    ''' <summary>
    ''' These are the four filter inputs of the String-returning variant.
    ''' </summary>
    Public Overloads Sub ServidorObterListaUsuariosAtivosExAsync(ByVal PWD As String, ByVal TipoCliente As Integer, ByVal Ativos As Boolean, ByVal Inativos As Boolean, ByVal userState As Object)
        If (Me.ServidorObterListaUsuariosAtivosExOperationCompleted Is Nothing) Then
            Me.ServidorObterListaUsuariosAtivosExOperationCompleted = AddressOf Me.OnServidorObterListaUsuariosAtivosExOperationCompleted
        End If
        ' The array order matches the ClasseCliente and DataTable variants, so one set of inputs
        ' works for all three.
        Me.InvokeAsync("ServidorObterListaUsuariosAtivosEx", New Object() {PWD, TipoCliente, Ativos, Inativos}, Me.ServidorObterListaUsuariosAtivosExOperationCompleted, userState)
    End Sub

    Private Sub OnServidorObterListaUsuariosAtivosExOperationCompleted(ByVal arg As Object)
        If (Not (Me.ServidorObterListaUsuariosAtivosExCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' Subscribers receive the String reply through the argument class.
            RaiseEvent ServidorObterListaUsuariosAtivosExCompleted(Me, New ServidorObterListaUsuariosAtivosExCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' TipoResultado is added as a fifth element after the filters. It is only forwarded; the
    ''' server decides what the returned ClasseResultado contains.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.fornecedor.example/ServidorObterListaUsuariosAtivosResultado", RequestNamespace:="http://www.fornecedor.example/", ResponseNamespace:="http://www.fornecedor.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
    Public Function ServidorObterListaUsuariosAtivosResultado(ByVal PWD As String, ByVal TipoCliente As Integer, ByVal Ativos As Boolean, ByVal Inativos As Boolean, ByVal TipoResultado As Integer) As ClasseResultado
        ' ServidorObterListaUsuariosAtivosResultado(pwd, 1, True, True, 3) sends {pwd, 1, True,
        ' True, 3}. Swapping TipoCliente and TipoResultado in this array would still compile,
        ' since both are Integer, but each value would go out under the other element.
        Dim results() As Object = Me.Invoke("ServidorObterListaUsuariosAtivosResultado", New Object() {PWD, TipoCliente, Ativos, Inativos, TipoResultado})
        Return CType(results(0), ClasseResultado)
    End Function

    Public Overloads Sub ServidorObterListaUsuariosAtivosResultadoAsync(ByVal PWD As String, ByVal TipoCliente As Integer, ByVal Ativos As Boolean, ByVal Inativos As Boolean, ByVal TipoResultado As Integer)
        Me.ServidorObterListaUsuariosAtivosResultadoAsync(PWD, TipoCliente, Ativos, Inativos, TipoResultado, Nothing)
    End Sub

    ''' <summary>
    ''' The five inputs plus userState follow the blocking method's order.
    ''' </summary>
    Public Overloads Sub ServidorObterListaUsuariosAtivosResultadoAsync(ByVal PWD As String, ByVal TipoCliente As Integer, ByVal Ativos As Boolean, ByVal Inativos As Boolean, ByVal TipoResultado As Integer, ByVal userState As Object)
        If (Me.ServidorObterListaUsuariosAtivosResultadoOperationCompleted Is Nothing) Then
            Me.ServidorObterListaUsuariosAtivosResultadoOperationCompleted = AddressOf Me.OnServidorObterListaUsuariosAtivosResultadoOperationCompleted
        End If
        ' The same five-value array as the blocking call is used here.
        Me.InvokeAsync("ServidorObterListaUsuariosAtivosResultado", New Object() {PWD, TipoCliente, Ativos, Inativos, TipoResultado}, Me.ServidorObterListaUsuariosAtivosResultadoOperationCompleted, userState)
    End Sub

    Private Sub OnServidorObterListaUsuariosAtivosResultadoOperationCompleted(ByVal arg As Object)
        If (Not (Me.ServidorObterListaUsuariosAtivosResultadoCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' Subscribers get the ClasseResultado from the argument class.
            RaiseEvent ServidorObterListaUsuariosAtivosResultadoCompleted(Me, New ServidorObterListaUsuariosAtivosResultadoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' This Sub returns no value, yet the call still blocks until the server answers.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.fornecedor.example/ServidorForcarLogin", RequestNamespace:="http://www.fornecedor.example/", ResponseNamespace:="http://www.fornecedor.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
    Public Sub ServidorForcarLogin(ByVal PWD As String, ByVal NS As String)
        ' The result array is discarded, but a fault from the server is still raised as an
        ' exception by Invoke.
        Me.Invoke("ServidorForcarLogin", New Object() {PWD, NS})
    End Sub

    Public Overloads Sub ServidorForcarLoginAsync(ByVal PWD As String, ByVal NS As String)
        Me.ServidorForcarLoginAsync(PWD, NS, Nothing)
    End Sub

    ''' <summary>
    ''' Completion of this call carries only the error, cancellation and state; there is no result.
    ''' </summary>
    Public Overloads Sub ServidorForcarLoginAsync(ByVal PWD As String, ByVal NS As String, ByVal userState As Object)
        If (Me.ServidorForcarLoginOperationCompleted Is Nothing) Then
            Me.ServidorForcarLoginOperationCompleted = AddressOf Me.OnServidorForcarLoginOperationCompleted
        End If
        ' The same two-value array as the blocking call is sent.
        Me.InvokeAsync("ServidorForcarLogin", New Object() {PWD, NS}, Me.ServidorForcarLoginOperationCompleted, userState)
    End Sub

    Private Sub OnServidorForcarLoginOperationCompleted(ByVal arg As Object)
        If (Not (Me.ServidorForcarLoginCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' Like the ServidorEliminarTarefa handler, this one raises a plain
            ' AsyncCompletedEventArgs because there is no result for subscribers to read.
            RaiseEvent ServidorForcarLoginCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' The parameter order here differs from the Servidor operations: Key comes first and PWD
    ''' third. Callers must follow this signature, not the earlier ones.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.fornecedor.example/CalroliaApiGetInfoCli", RequestNamespace:="http://www.fornecedor.example/", ResponseNamespace:="http://www.fornecedor.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
    Public Function CalroliaApiGetInfoCli(ByVal Key As String, ByVal NS As String, ByVal PWD As String, ByVal AuthHash As String, ByVal KeyComando As String, ByVal ExtraParams As String) As ClasseResultado
        ' Six strings are sent in this order. Because they are all String, a reordering would
        ' compile but would put the values under the wrong elements.
        Dim results() As Object = Me.Invoke("CalroliaApiGetInfoCli", New Object() {Key, NS, PWD, AuthHash, KeyComando, ExtraParams})
        Return CType(results(0), ClasseResultado)
    End Function

    Public Overloads Sub CalroliaApiGetInfoCliAsync(ByVal Key As String, ByVal NS As String, ByVal PWD As String, ByVal AuthHash As String, ByVal KeyComando As String, ByVal ExtraParams As String)
        Me.CalroliaApiGetInfoCliAsync(Key, NS, PWD, AuthHash, KeyComando, ExtraParams, Nothing)
    End Sub

    ''' <summary>
    ''' The six strings plus userState keep the blocking method's order.
    ''' </summary>
    Public Overloads Sub CalroliaApiGetInfoCliAsync(ByVal Key As String, ByVal NS As String, ByVal PWD As String, ByVal AuthHash As String, ByVal KeyComando As String, ByVal ExtraParams As String, ByVal userState As Object)
        If (Me.CalroliaApiGetInfoCliOperationCompleted Is Nothing) Then
            Me.CalroliaApiGetInfoCliOperationCompleted = AddressOf Me.OnCalroliaApiGetInfoCliOperationCompleted
        End If
        ' The array must match the blocking method's order, element for element.
        Me.InvokeAsync("CalroliaApiGetInfoCli", New Object() {Key, NS, PWD, AuthHash, KeyComando, ExtraParams}, Me.CalroliaApiGetInfoCliOperationCompleted, userState)
    End Sub

    Private Sub OnCalroliaApiGetInfoCliOperationCompleted(ByVal arg As Object)
        If (Not (Me.CalroliaApiGetInfoCliCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' The ClasseResultado reaches subscribers through the argument class.
            RaiseEvent CalroliaApiGetInfoCliCompleted(Me, New CalroliaApiGetInfoCliCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' This operation puts NS first and PWD third and also sends TimeOut. TimeOut is only a message
    ''' value here; it does not set this proxy's own Timeout property.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.fornecedor.example/ConsumidorAgendaObterListaAgendas", RequestNamespace:="http://www.fornecedor.example/", ResponseNamespace:="http://www.fornecedor.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
    Public Function ConsumidorAgendaObterListaAgendas(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
        ' For example, ConsumidorAgendaObterListaAgendas(ns, usr, pwd, org, 2, 30) sends {ns, usr,
        ' pwd, org, 2, 30}, so the request has six child elements.
        Dim results() As Object = Me.Invoke("ConsumidorAgendaObterListaAgendas", New Object() {NS, Usuario, PWD, Origem, TipoResultado, TimeOut})
        Return CType(results(0), ClasseResultado)
    End Function

    Public Overloads Sub ConsumidorAgendaObterListaAgendasAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
        Me.ConsumidorAgendaObterListaAgendasAsync(NS, Usuario, PWD, Origem, TipoResultado, TimeOut, Nothing)
    End Sub

    ''' <summary>
    ''' The six inputs plus userState mirror the blocking signature.
    ''' </summary>
    Public Overloads Sub ConsumidorAgendaObterListaAgendasAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
        If (Me.ConsumidorAgendaObterListaAgendasOperationCompleted Is Nothing) Then
            Me.ConsumidorAgendaObterListaAgendasOperationCompleted = AddressOf Me.OnConsumidorAgendaObterListaAgendasOperationCompleted
        End If
        ' Even on this async path, the TimeOut value goes into the message and does not limit how
        ' long this proxy waits.
        Me.InvokeAsync("ConsumidorAgendaObterListaAgendas", New Object() {NS, Usuario, PWD, Origem, TipoResultado, TimeOut}, Me.ConsumidorAgendaObterListaAgendasOperationCompleted, userState)
    End Sub

    Private Sub OnConsumidorAgendaObterListaAgendasOperationCompleted(ByVal arg As Object)
        If (Not (Me.ConsumidorAgendaObterListaAgendasCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' Subscribers get the ClasseResultado through the typed argument class.
            RaiseEvent ConsumidorAgendaObterListaAgendasCompleted(Me, New ConsumidorAgendaObterListaAgendasCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' campos sits between Origem and TipoResultado and is passed through unchanged as a String.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.fornecedor.example/ConsumidorAgendaObterListaTiposDeAtendimento", RequestNamespace:="http://www.fornecedor.example/", ResponseNamespace:="http://www.fornecedor.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
    Public Function ConsumidorAgendaObterListaTiposDeAtendimento(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal campos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
        ' Seven values are sent. Dropping campos from the array would shift TipoResultado and
        ' TimeOut one place to the left, out of line with the parameters.
        Dim results() As Object = Me.Invoke("ConsumidorAgendaObterListaTiposDeAtendimento", New Object() {NS, Usuario, PWD, Origem, campos, TipoResultado, TimeOut})
        Return CType(results(0), ClasseResultado)
    End Function

    Public Overloads Sub ConsumidorAgendaObterListaTiposDeAtendimentoAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal campos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
        Me.ConsumidorAgendaObterListaTiposDeAtendimentoAsync(NS, Usuario, PWD, Origem, campos, TipoResultado, TimeOut, Nothing)
    End Sub

    ''' <summary>
    ''' The seven inputs plus userState follow the blocking method.
    ''' </summary>
    Public Overloads Sub ConsumidorAgendaObterListaTiposDeAtendimentoAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal campos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
        If (Me.ConsumidorAgendaObterListaTiposDeAtendimentoOperationCompleted Is Nothing) Then
            Me.ConsumidorAgendaObterListaTiposDeAtendimentoOperationCompleted = AddressOf Me.OnConsumidorAgendaObterListaTiposDeAtendimentoOperationCompleted
        End If
        ' The array must list the seven values in the blocking method's order.
        Me.InvokeAsync("ConsumidorAgendaObterListaTiposDeAtendimento", New Object() {NS, Usuario, PWD, Origem, campos, TipoResultado, TimeOut}, Me.ConsumidorAgendaObterListaTiposDeAtendimentoOperationCompleted, userState)
    End Sub

    Private Sub OnConsumidorAgendaObterListaTiposDeAtendimentoOperationCompleted(ByVal arg As Object)
        If (Not (Me.ConsumidorAgendaObterListaTiposDeAtendimentoCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' The ClasseResultado from invokeArgs.Results reaches subscribers through the argument
            ' class.
            RaiseEvent ConsumidorAgendaObterListaTiposDeAtendimentoCompleted(Me, New ConsumidorAgendaObterListaTiposDeAtendimentoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' This takes the same six inputs, in the same order, as ConsumidorAgendaObterListaAgendas;
    ''' only the operation name, and so the SOAP action, differs.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.fornecedor.example/ConsumidorAgendaObterListaAgendasUsuario", RequestNamespace:="http://www.fornecedor.example/", ResponseNamespace:="http://www.fornecedor.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
    Public Function ConsumidorAgendaObterListaAgendasUsuario(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
        ' The array order NS, Usuario, PWD, Origem, TipoResultado, TimeOut matches the parameter
        ' list.
        Dim results() As Object = Me.Invoke("ConsumidorAgendaObterListaAgendasUsuario", New Object() {NS, Usuario, PWD, Origem, TipoResultado, TimeOut})
        ' The result is the ClasseResultado rebuilt from the reply, or Nothing when the reply
        ' carries no result element.
        Return CType(results(0), ClasseResultado)
    End Function
End Class
End Namespace
