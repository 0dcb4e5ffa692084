' Sends requests for remote SOAP operations through the SoapHttpClientProtocol base class: patient
' lookups, patient image downloads, image lists, image uploads and a cloud folder share. Each
' synchronous function packs its arguments, in declared order, into an object array, hands them
' with the operation name to Invoke, and casts the first returned element to ClasseResultado. On
' the asynchronous side, a short overload forwards with a Nothing user state. A full overload
' builds the completion callback once in a per-operation field and calls InvokeAsync, and a
' private handler turns the base class's InvokeCompletedEventArgs into the operation's own event
' arguments before raising its Completed event. Every call begins with the NS, Usuario, PWD and
' Origem strings, and every call except the folder share ends with the TipoResultado and TimeOut
' integers.
Namespace ServicosDoctors
Partial Public Class Servicos
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

    ''' <summary>
    ''' Convenience overload for callers that do not need to tell concurrent requests apart; it
    ''' passes Nothing as the user state, so the completion event's UserState will be Nothing for
    ''' requests started here.
    ''' </summary>
    Public Overloads Sub ConsumidorNuvemCompartilharPastaAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal DataCenter As Boolean, ByVal NSCompartilhar As String, ByVal UsuarioCompartilhar As String, ByVal PastaCompartilhar As String)
        Me.ConsumidorNuvemCompartilharPastaAsync(NS, Usuario, PWD, Origem, DataCenter, NSCompartilhar, UsuarioCompartilhar, PastaCompartilhar, Nothing)
    End Sub

    ''' <summary>
    ''' Starts the folder share without blocking the caller. The result arrives later through the
    ''' ConsumidorNuvemCompartilharPastaCompleted event, and errors are reported there rather than
    ''' thrown. userState is handed back unchanged in the event arguments so a handler can match a
    ''' completion to the request that caused it.
    ''' </summary>
    Public Overloads Sub ConsumidorNuvemCompartilharPastaAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal DataCenter As Boolean, ByVal NSCompartilhar As String, ByVal UsuarioCompartilhar As String, ByVal PastaCompartilhar As String, ByVal userState As Object)
        ' The completion callback is created on the first asynchronous call only and kept in the
        ' field, so later calls reuse the same delegate instead of allocating a new one each time.
        If (Me.ConsumidorNuvemCompartilharPastaOperationCompleted Is Nothing) Then
            Me.ConsumidorNuvemCompartilharPastaOperationCompleted = AddressOf Me.OnConsumidorNuvemCompartilharPastaOperationCompleted
        End If
        ' The array order must match the parameter order the operation is serialized with, because
        ' the base class maps the array to parameters by position. For example, swapping
        ' DataCenter and NSCompartilhar here would send a Boolean where a string is expected. The
        ' callback runs through the synchronization context captured when InvokeAsync is called,
        ' so in a UI application the event is raised on the UI thread.
        Me.InvokeAsync("ConsumidorNuvemCompartilharPasta", New Object() {NS, Usuario, PWD, Origem, DataCenter, NSCompartilhar, UsuarioCompartilhar, PastaCompartilhar}, Me.ConsumidorNuvemCompartilharPastaOperationCompleted, userState)
    End Sub

    ''' <summary>
    ''' Receives the base class's completion notification and republishes it as the
    ''' operation-specific event, so subscribers never handle the raw callback argument themselves.
    ''' </summary>
    Private Sub OnConsumidorNuvemCompartilharPastaOperationCompleted(ByVal arg As Object)
        ' ConsumidorNuvemCompartilharPastaCompletedEvent is the hidden backing field of the event.
        ' When no handler is attached, the check skips the cast and the allocation of event
        ' arguments entirely.
        If (Not (Me.ConsumidorNuvemCompartilharPastaCompletedEvent) Is Nothing) Then
            ' The base class always passes an InvokeCompletedEventArgs to this callback, which is
            ' why the cast is made without a type test.
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' The raw Results array, any Error, the Cancelled flag and the caller's UserState are
            ' copied into the event arguments as they are. A failed call therefore still raises
            ' the event, with Error set.
            RaiseEvent ConsumidorNuvemCompartilharPastaCompleted(Me, New ConsumidorNuvemCompartilharPastaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Document/literal, wrapped style: the arguments are serialized as child elements of one
    ''' wrapper element named after the operation, in the request namespace given here. The reply is
    ''' read from the matching response namespace. The first string is sent as the SOAP action
    ''' header.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorPacienteObterPaciente", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
    Public Function ConsumidorPacienteObterPaciente(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal Paciente As String, ByVal Campos As String, ByVal MaximoPacientes As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
        ' Blocks until the reply arrives. The name string must equal this function's name, because
        ' the base class finds the attribute and parameter metadata by that name. A SOAP fault
        ' surfaces as an exception instead of a return value.
        Dim results() As Object = Me.Invoke("ConsumidorPacienteObterPaciente", New Object() {NS, Usuario, PWD, Origem, Paciente, Campos, MaximoPacientes, TipoResultado, TimeOut})
        ' The return value of the operation is the first element of results; any further elements
        ' would belong to output parameters, of which this operation has none.
        Return CType(results(0), ClasseResultado)
    End Function

    ''' <summary>
    ''' Same as the full overload below, with a Nothing user state.
    ''' </summary>
    Public Overloads Sub ConsumidorPacienteObterPacienteAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal Paciente As String, ByVal Campos As String, ByVal MaximoPacientes As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
        Me.ConsumidorPacienteObterPacienteAsync(NS, Usuario, PWD, Origem, Paciente, Campos, MaximoPacientes, TipoResultado, TimeOut, Nothing)
    End Sub

    ''' <summary>
    ''' Asynchronous form of ConsumidorPacienteObterPaciente. It reuses that function's metadata,
    ''' found by name, so both send identical requests and differ only in how the result comes back.
    ''' </summary>
    Public Overloads Sub ConsumidorPacienteObterPacienteAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal Paciente As String, ByVal Campos As String, ByVal MaximoPacientes As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
        ' Lazily builds the completion delegate once; later calls reuse it.
        If (Me.ConsumidorPacienteObterPacienteOperationCompleted Is Nothing) Then
            Me.ConsumidorPacienteObterPacienteOperationCompleted = AddressOf Me.OnConsumidorPacienteObterPacienteOperationCompleted
        End If
        ' The argument order here must stay identical to the synchronous call above, since both
        ' are matched positionally against the same parameter list.
        Me.InvokeAsync("ConsumidorPacienteObterPaciente", New Object() {NS, Usuario, PWD, Origem, Paciente, Campos, MaximoPacientes, TipoResultado, TimeOut}, Me.ConsumidorPacienteObterPacienteOperationCompleted, userState)
    End Sub

    ''' <summary>
    ''' Raises ConsumidorPacienteObterPacienteCompleted with the copied results, error, cancellation
    ''' flag and user state, but only when at least one handler is attached.
    ''' </summary>
    Private Sub OnConsumidorPacienteObterPacienteOperationCompleted(ByVal arg As Object)
        If (Not (Me.ConsumidorPacienteObterPacienteCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent ConsumidorPacienteObterPacienteCompleted(Me, New ConsumidorPacienteObterPacienteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Takes exactly the same nine parameters as ConsumidorPacienteObterPaciente and differs only
    ''' in the operation name and SOAP action sent. Which one is called decides which server
    ''' operation interprets Paciente, Campos and MaximoPacientes.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorPacienteObterPacienteNome", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
    Public Function ConsumidorPacienteObterPacienteNome(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal Paciente As String, ByVal Campos As String, ByVal MaximoPacientes As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
        ' The TimeOut argument travels in the request body as ordinary data for the server; it
        ' does not change how long this client waits, which is governed by the base class's own
        ' Timeout property.
        Dim results() As Object = Me.Invoke("ConsumidorPacienteObterPacienteNome", New Object() {NS, Usuario, PWD, Origem, Paciente, Campos, MaximoPacientes, TipoResultado, TimeOut})
        Return CType(results(0), ClasseResultado)
    End Function

    Public Overloads Sub ConsumidorPacienteObterPacienteNomeAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal Paciente As String, ByVal Campos As String, ByVal MaximoPacientes As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
        Me.ConsumidorPacienteObterPacienteNomeAsync(NS, Usuario, PWD, Origem, Paciente, Campos, MaximoPacientes, TipoResultado, TimeOut, Nothing)
    End Sub

    ''' <summary>
    ''' Asynchronous counterpart of ConsumidorPacienteObterPacienteNome; the result comes through
    ''' ConsumidorPacienteObterPacienteNomeCompleted.
    ''' </summary>
    Public Overloads Sub ConsumidorPacienteObterPacienteNomeAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal Paciente As String, ByVal Campos As String, ByVal MaximoPacientes As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
        If (Me.ConsumidorPacienteObterPacienteNomeOperationCompleted Is Nothing) Then
            Me.ConsumidorPacienteObterPacienteNomeOperationCompleted = AddressOf Me.OnConsumidorPacienteObterPacienteNomeOperationCompleted
        End If
        Me.InvokeAsync("ConsumidorPacienteObterPacienteNome", New Object() {NS, Usuario, PWD, Origem, Paciente, Campos, MaximoPacientes, TipoResultado, TimeOut}, Me.ConsumidorPacienteObterPacienteNomeOperationCompleted, userState)
    End Sub

    ''' <summary>
    ''' Republishes the completion as ConsumidorPacienteObterPacienteNomeCompleted, skipping all
    ''' work when nobody is subscribed.
    ''' </summary>
    Private Sub OnConsumidorPacienteObterPacienteNomeOperationCompleted(ByVal arg As Object)
        If (Not (Me.ConsumidorPacienteObterPacienteNomeCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent ConsumidorPacienteObterPacienteNomeCompleted(Me, New ConsumidorPacienteObterPacienteNomeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Unlike the two lookups above, Paciente is an Integer here, so the request carries a numeric
    ''' value in that element rather than text.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorPacienteObterPacienteCodigo", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
    Public Function ConsumidorPacienteObterPacienteCodigo(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal Paciente As Integer, ByVal Campos As String, ByVal MaximoPacientes As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
        ' Paciente is boxed as an Integer in the array; passing it in any other position would
        ' break the positional match with the declared parameters.
        Dim results() As Object = Me.Invoke("ConsumidorPacienteObterPacienteCodigo", New Object() {NS, Usuario, PWD, Origem, Paciente, Campos, MaximoPacientes, TipoResultado, TimeOut})
        Return CType(results(0), ClasseResultado)
    End Function

    Public Overloads Sub ConsumidorPacienteObterPacienteCodigoAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal Paciente As Integer, ByVal Campos As String, ByVal MaximoPacientes As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
        Me.ConsumidorPacienteObterPacienteCodigoAsync(NS, Usuario, PWD, Origem, Paciente, Campos, MaximoPacientes, TipoResultado, TimeOut, Nothing)
    End Sub

    ''' <summary>
    ''' Asynchronous counterpart of ConsumidorPacienteObterPacienteCodigo; it keeps the Integer type
    ''' of Paciente in its signature so the request matches the synchronous one.
    ''' </summary>
    Public Overloads Sub ConsumidorPacienteObterPacienteCodigoAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal Paciente As Integer, ByVal Campos As String, ByVal MaximoPacientes As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
        If (Me.ConsumidorPacienteObterPacienteCodigoOperationCompleted Is Nothing) Then
            Me.ConsumidorPacienteObterPacienteCodigoOperationCompleted = AddressOf Me.OnConsumidorPacienteObterPacienteCodigoOperationCompleted
        End If
        Me.InvokeAsync("ConsumidorPacienteObterPacienteCodigo", New Object() {NS, Usuario, PWD, Origem, Paciente, Campos, MaximoPacientes, TipoResultado, TimeOut}, Me.ConsumidorPacienteObterPacienteCodigoOperationCompleted, userState)
    End Sub

    ''' <summary>
    ''' Raises ConsumidorPacienteObterPacienteCodigoCompleted only when a handler exists.
    ''' </summary>
    Private Sub OnConsumidorPacienteObterPacienteCodigoOperationCompleted(ByVal arg As Object)
        If (Not (Me.ConsumidorPacienteObterPacienteCodigoCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent ConsumidorPacienteObterPacienteCodigoCompleted(Me, New ConsumidorPacienteObterPacienteCodigoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Requests one image identified by the ArquivoImagem string, with LarguraImagem and
    ''' AlturaImagem sent as two separate Integer elements in that order.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorPacienteObterImagemPaciente", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
    Public Function ConsumidorPacienteObterImagemPaciente(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal ArquivoImagem As String, ByVal LarguraImagem As Integer, ByVal AlturaImagem As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
        ' Whatever the server returns is cast to ClasseResultado. If the first element is Nothing,
        ' the function returns Nothing instead of throwing, so callers should test the result
        ' before using it.
        Dim results() As Object = Me.Invoke("ConsumidorPacienteObterImagemPaciente", New Object() {NS, Usuario, PWD, Origem, ArquivoImagem, LarguraImagem, AlturaImagem, TipoResultado, TimeOut})
        Return CType(results(0), ClasseResultado)
    End Function

    Public Overloads Sub ConsumidorPacienteObterImagemPacienteAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal ArquivoImagem As String, ByVal LarguraImagem As Integer, ByVal AlturaImagem As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
        Me.ConsumidorPacienteObterImagemPacienteAsync(NS, Usuario, PWD, Origem, ArquivoImagem, LarguraImagem, AlturaImagem, TipoResultado, TimeOut, Nothing)
    End Sub

    ''' <summary>
    ''' Asynchronous counterpart of ConsumidorPacienteObterImagemPaciente; width and height keep the
    ''' same positions in the array as in the synchronous call.
    ''' </summary>
    Public Overloads Sub ConsumidorPacienteObterImagemPacienteAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal ArquivoImagem As String, ByVal LarguraImagem As Integer, ByVal AlturaImagem As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
        If (Me.ConsumidorPacienteObterImagemPacienteOperationCompleted Is Nothing) Then
            Me.ConsumidorPacienteObterImagemPacienteOperationCompleted = AddressOf Me.OnConsumidorPacienteObterImagemPacienteOperationCompleted
        End If
        Me.InvokeAsync("ConsumidorPacienteObterImagemPaciente", New Object() {NS, Usuario, PWD, Origem, ArquivoImagem, LarguraImagem, AlturaImagem, TipoResultado, TimeOut}, Me.ConsumidorPacienteObterImagemPacienteOperationCompleted, userState)
    End Sub

    ''' <summary>
    ''' Raises ConsumidorPacienteObterImagemPacienteCompleted, passing on Error unchanged so a
    ''' handler must check it before reading results.
    ''' </summary>
    Private Sub OnConsumidorPacienteObterImagemPacienteOperationCompleted(ByVal arg As Object)
        If (Not (Me.ConsumidorPacienteObterImagemPacienteCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent ConsumidorPacienteObterImagemPacienteCompleted(Me, New ConsumidorPacienteObterImagemPacienteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Same parameter list as ConsumidorPacienteObterImagemPaciente; only the operation name and
    ''' SOAP action differ.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorPacienteObterImagemFichaPaciente", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
    Public Function ConsumidorPacienteObterImagemFichaPaciente(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal ArquivoImagem As String, ByVal LarguraImagem As Integer, ByVal AlturaImagem As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
        Dim results() As Object = Me.Invoke("ConsumidorPacienteObterImagemFichaPaciente", New Object() {NS, Usuario, PWD, Origem, ArquivoImagem, LarguraImagem, AlturaImagem, TipoResultado, TimeOut})
        Return CType(results(0), ClasseResultado)
    End Function

    Public Overloads Sub ConsumidorPacienteObterImagemFichaPacienteAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal ArquivoImagem As String, ByVal LarguraImagem As Integer, ByVal AlturaImagem As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
        Me.ConsumidorPacienteObterImagemFichaPacienteAsync(NS, Usuario, PWD, Origem, ArquivoImagem, LarguraImagem, AlturaImagem, TipoResultado, TimeOut, Nothing)
    End Sub

    ''' <summary>
    ''' Asynchronous counterpart of ConsumidorPacienteObterImagemFichaPaciente.
    ''' </summary>
    Public Overloads Sub ConsumidorPacienteObterImagemFichaPacienteAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal ArquivoImagem As String, ByVal LarguraImagem As Integer, ByVal AlturaImagem As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
        If (Me.ConsumidorPacienteObterImagemFichaPacienteOperationCompleted Is Nothing) Then
            Me.ConsumidorPacienteObterImagemFichaPacienteOperationCompleted = AddressOf Me.OnConsumidorPacienteObterImagemFichaPacienteOperationCompleted
        End If
        Me.InvokeAsync("ConsumidorPacienteObterImagemFichaPaciente", New Object() {NS, Usuario, PWD, Origem, ArquivoImagem, LarguraImagem, AlturaImagem, TipoResultado, TimeOut}, Me.ConsumidorPacienteObterImagemFichaPacienteOperationCompleted, userState)
    End Sub

    ''' <summary>
    ''' Raises ConsumidorPacienteObterImagemFichaPacienteCompleted only when subscribed.
    ''' </summary>
    Private Sub OnConsumidorPacienteObterImagemFichaPacienteOperationCompleted(ByVal arg As Object)
        If (Not (Me.ConsumidorPacienteObterImagemFichaPacienteCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent ConsumidorPacienteObterImagemFichaPacienteCompleted(Me, New ConsumidorPacienteObterImagemFichaPacienteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' The image is selected by the numeric CodPaciente instead of a file name string; the width
    ''' and height arguments follow it exactly as in the other image requests.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorPacienteObterImagemPrincipalFichaPaciente", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
    Public Function ConsumidorPacienteObterImagemPrincipalFichaPaciente(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal LarguraImagem As Integer, ByVal AlturaImagem As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
        ' CodPaciente takes the fifth array slot, the place ArquivoImagem holds in the other image
        ' calls, so the order of the remaining arguments is unchanged.
        Dim results() As Object = Me.Invoke("ConsumidorPacienteObterImagemPrincipalFichaPaciente", New Object() {NS, Usuario, PWD, Origem, CodPaciente, LarguraImagem, AlturaImagem, TipoResultado, TimeOut})
        Return CType(results(0), ClasseResultado)
    End Function

    Public Overloads Sub ConsumidorPacienteObterImagemPrincipalFichaPacienteAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal LarguraImagem As Integer, ByVal AlturaImagem As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
        Me.ConsumidorPacienteObterImagemPrincipalFichaPacienteAsync(NS, Usuario, PWD, Origem, CodPaciente, LarguraImagem, AlturaImagem, TipoResultado, TimeOut, Nothing)
    End Sub

    ''' <summary>
    ''' Asynchronous counterpart of ConsumidorPacienteObterImagemPrincipalFichaPaciente; the result
    ''' arrives through its Completed event.
    ''' </summary>
    Public Overloads Sub ConsumidorPacienteObterImagemPrincipalFichaPacienteAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal LarguraImagem As Integer, ByVal AlturaImagem As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
        If (Me.ConsumidorPacienteObterImagemPrincipalFichaPacienteOperationCompleted Is Nothing) Then
            Me.ConsumidorPacienteObterImagemPrincipalFichaPacienteOperationCompleted = AddressOf Me.OnConsumidorPacienteObterImagemPrincipalFichaPacienteOperationCompleted
        End If
        Me.InvokeAsync("ConsumidorPacienteObterImagemPrincipalFichaPaciente", New Object() {NS, Usuario, PWD, Origem, CodPaciente, LarguraImagem, AlturaImagem, TipoResultado, TimeOut}, Me.ConsumidorPacienteObterImagemPrincipalFichaPacienteOperationCompleted, userState)
    End Sub

    ''' <summary>
    ''' Raises ConsumidorPacienteObterImagemPrincipalFichaPacienteCompleted only when a handler is
    ''' attached.
    ''' </summary>
    Private Sub OnConsumidorPacienteObterImagemPrincipalFichaPacienteOperationCompleted(ByVal arg As Object)
        If (Not (Me.ConsumidorPacienteObterImagemPrincipalFichaPacienteCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent ConsumidorPacienteObterImagemPrincipalFichaPacienteCompleted(Me, New ConsumidorPacienteObterImagemPrincipalFichaPacienteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Seven parameters only: there is no width, height or name, just CodPaciente followed by
    ''' TipoResultado and TimeOut.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorPacienteObterListaImagensFichaPaciente", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
    Public Function ConsumidorPacienteObterListaImagensFichaPaciente(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
        ' The seven-element array must follow the declared order: NS, Usuario, PWD, Origem,
        ' CodPaciente, TipoResultado, TimeOut.
        Dim results() As Object = Me.Invoke("ConsumidorPacienteObterListaImagensFichaPaciente", New Object() {NS, Usuario, PWD, Origem, CodPaciente, TipoResultado, TimeOut})
        Return CType(results(0), ClasseResultado)
    End Function

    Public Overloads Sub ConsumidorPacienteObterListaImagensFichaPacienteAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
        Me.ConsumidorPacienteObterListaImagensFichaPacienteAsync(NS, Usuario, PWD, Origem, CodPaciente, TipoResultado, TimeOut, Nothing)
    End Sub

    ''' <summary>
    ''' Asynchronous counterpart of ConsumidorPacienteObterListaImagensFichaPaciente.
    ''' </summary>
    Public Overloads Sub ConsumidorPacienteObterListaImagensFichaPacienteAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
        If (Me.ConsumidorPacienteObterListaImagensFichaPacienteOperationCompleted Is Nothing) Then
            Me.ConsumidorPacienteObterListaImagensFichaPacienteOperationCompleted = AddressOf Me.OnConsumidorPacienteObterListaImagensFichaPacienteOperationCompleted
        End If
        Me.InvokeAsync("ConsumidorPacienteObterListaImagensFichaPaciente", New Object() {NS, Usuario, PWD, Origem, CodPaciente, TipoResultado, TimeOut}, Me.ConsumidorPacienteObterListaImagensFichaPacienteOperationCompleted, userState)
    End Sub

    ''' <summary>
    ''' Raises ConsumidorPacienteObterListaImagensFichaPacienteCompleted only when subscribed.
    ''' </summary>
    Private Sub OnConsumidorPacienteObterListaImagensFichaPacienteOperationCompleted(ByVal arg As Object)
        If (Not (Me.ConsumidorPacienteObterListaImagensFichaPacienteCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent ConsumidorPacienteObterListaImagensFichaPacienteCompleted(Me, New ConsumidorPacienteObterListaImagensFichaPacienteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' Same seven-parameter shape as the ficha list above; only the operation name and SOAP action
    ''' differ.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorPacienteObterListaImagensPaciente", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
    Public Function ConsumidorPacienteObterListaImagensPaciente(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
        Dim results() As Object = Me.Invoke("ConsumidorPacienteObterListaImagensPaciente", New Object() {NS, Usuario, PWD, Origem, CodPaciente, TipoResultado, TimeOut})
        Return CType(results(0), ClasseResultado)
    End Function

    Public Overloads Sub ConsumidorPacienteObterListaImagensPacienteAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
        Me.ConsumidorPacienteObterListaImagensPacienteAsync(NS, Usuario, PWD, Origem, CodPaciente, TipoResultado, TimeOut, Nothing)
    End Sub

    ''' <summary>
    ''' Asynchronous counterpart of ConsumidorPacienteObterListaImagensPaciente.
    ''' </summary>
    Public Overloads Sub ConsumidorPacienteObterListaImagensPacienteAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
        If (Me.ConsumidorPacienteObterListaImagensPacienteOperationCompleted Is Nothing) Then
            Me.ConsumidorPacienteObterListaImagensPacienteOperationCompleted = AddressOf Me.OnConsumidorPacienteObterListaImagensPacienteOperationCompleted
        End If
        Me.InvokeAsync("ConsumidorPacienteObterListaImagensPaciente", New Object() {NS, Usuario, PWD, Origem, CodPaciente, TipoResultado, TimeOut}, Me.ConsumidorPacienteObterListaImagensPacienteOperationCompleted, userState)
    End Sub

    ''' <summary>
    ''' Raises ConsumidorPacienteObterListaImagensPacienteCompleted only when a handler is attached.
    ''' </summary>
    Private Sub OnConsumidorPacienteObterListaImagensPacienteOperationCompleted(ByVal arg As Object)
        If (Not (Me.ConsumidorPacienteObterListaImagensPacienteCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent ConsumidorPacienteObterListaImagensPacienteCompleted(Me, New ConsumidorPacienteObterListaImagensPacienteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' The XmlElement attribute makes Imagem travel as base64 text, which grows the payload by
    ''' about four thirds. For example, a 300000-byte image becomes 400000 characters in the request
    ''' body, so large uploads take noticeably longer than their byte count suggests.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorPacienteEnviarImagemPaciente", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
    Public Function ConsumidorPacienteEnviarImagemPaciente(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal NomeArquivo As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal Imagem() As Byte, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
        ' Imagem goes into the array as the same byte array reference, positioned between
        ' NomeArquivo and TipoResultado.
        Dim results() As Object = Me.Invoke("ConsumidorPacienteEnviarImagemPaciente", New Object() {NS, Usuario, PWD, Origem, CodPaciente, NomeArquivo, Imagem, TipoResultado, TimeOut})
        Return CType(results(0), ClasseResultado)
    End Function

    ''' <summary>
    ''' The asynchronous overloads carry no base64 attribute themselves; encoding still follows the
    ''' synchronous function above, because InvokeAsync looks up its metadata by operation name.
    ''' </summary>
    Public Overloads Sub ConsumidorPacienteEnviarImagemPacienteAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal NomeArquivo As String, ByVal Imagem() As Byte, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
        Me.ConsumidorPacienteEnviarImagemPacienteAsync(NS, Usuario, PWD, Origem, CodPaciente, NomeArquivo, Imagem, TipoResultado, TimeOut, Nothing)
    End Sub

    ''' <summary>
    ''' Asynchronous counterpart of ConsumidorPacienteEnviarImagemPaciente. The request goes out
    ''' while the caller continues, so changing the Imagem array before the Completed event arrives
    ''' could alter what is sent.
    ''' </summary>
    Public Overloads Sub ConsumidorPacienteEnviarImagemPacienteAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal NomeArquivo As String, ByVal Imagem() As Byte, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
        If (Me.ConsumidorPacienteEnviarImagemPacienteOperationCompleted Is Nothing) Then
            Me.ConsumidorPacienteEnviarImagemPacienteOperationCompleted = AddressOf Me.OnConsumidorPacienteEnviarImagemPacienteOperationCompleted
        End If
        Me.InvokeAsync("ConsumidorPacienteEnviarImagemPaciente", New Object() {NS, Usuario, PWD, Origem, CodPaciente, NomeArquivo, Imagem, TipoResultado, TimeOut}, Me.ConsumidorPacienteEnviarImagemPacienteOperationCompleted, userState)
    End Sub

    ''' <summary>
    ''' Raises ConsumidorPacienteEnviarImagemPacienteCompleted only when someone is subscribed,
    ''' reporting upload errors through Error.
    ''' </summary>
    Private Sub OnConsumidorPacienteEnviarImagemPacienteOperationCompleted(ByVal arg As Object)
        If (Not (Me.ConsumidorPacienteEnviarImagemPacienteCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent ConsumidorPacienteEnviarImagemPacienteCompleted(Me, New ConsumidorPacienteEnviarImagemPacienteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    ''' <summary>
    ''' ImagemPrincipal replaces the file name of the other upload and is sent as a Boolean element;
    ''' the image bytes are base64 encoded in the same way.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorPacienteEnviarImagemFichaPaciente", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
    Public Function ConsumidorPacienteEnviarImagemFichaPaciente(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal ImagemPrincipal As Boolean, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal Imagem() As Byte, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
        ' The array order puts ImagemPrincipal in the sixth slot and Imagem in the seventh,
        ' matching the declared parameter order.
        Dim results() As Object = Me.Invoke("ConsumidorPacienteEnviarImagemFichaPaciente", New Object() {NS, Usuario, PWD, Origem, CodPaciente, ImagemPrincipal, Imagem, TipoResultado, TimeOut})
        Return CType(results(0), ClasseResultado)
    End Function

    Public Overloads Sub ConsumidorPacienteEnviarImagemFichaPacienteAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal ImagemPrincipal As Boolean, ByVal Imagem() As Byte, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
        Me.ConsumidorPacienteEnviarImagemFichaPacienteAsync(NS, Usuario, PWD, Origem, CodPaciente, ImagemPrincipal, Imagem, TipoResultado, TimeOut, Nothing)
    End Sub

    ''' <summary>
    ''' Asynchronous counterpart of ConsumidorPacienteEnviarImagemFichaPaciente; its encoding comes
    ''' from the synchronous function's attributes, found by name.
    ''' </summary>
    Public Overloads Sub ConsumidorPacienteEnviarImagemFichaPacienteAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal ImagemPrincipal As Boolean, ByVal Imagem() As Byte, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
        If (Me.ConsumidorPacienteEnviarImagemFichaPacienteOperationCompleted Is Nothing) Then
            Me.ConsumidorPacienteEnviarImagemFichaPacienteOperationCompleted = AddressOf Me.OnConsumidorPacienteEnviarImagemFichaPacienteOperationCompleted
        End If
        Me.InvokeAsync("ConsumidorPacienteEnviarImagemFichaPaciente", New Object() {NS, Usuario, PWD, Origem, CodPaciente, ImagemPrincipal, Imagem, TipoResultado, TimeOut}, Me.ConsumidorPacienteEnviarImagemFichaPacienteOperationCompleted, userState)
    End Sub

    ''' <summary>
    ''' Raises ConsumidorPacienteEnviarImagemFichaPacienteCompleted with the copied outcome, but
    ''' only when a handler is attached.
    ''' </summary>
    Private Sub OnConsumidorPacienteEnviarImagemFichaPacienteOperationCompleted(ByVal arg As Object)
        If (Not (Me.ConsumidorPacienteEnviarImagemFichaPacienteCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent ConsumidorPacienteEnviarImagemFichaPacienteCompleted(Me, New ConsumidorPacienteEnviarImagemFichaPacienteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

End Class 'Servicos
End Namespace
