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
        ''' The action URI is sent as the SOAPAction header and must match the server exactly. With
        ''' Literal use and the Wrapped style, the parameters travel in order as child elements of
        ''' one element named after the operation, in RequestNamespace.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.servicos.example/ConsumidorTelefonesObterAgendaTelefonicaGeral", RequestNamespace:="http://www.servicos.example/", ResponseNamespace:="http://www.servicos.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorTelefonesObterAgendaTelefonicaGeral(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomePesquisa As String, ByVal Campos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' Invoke finds the SOAP metadata by this name string, so it must stay equal to the
            ' name of the enclosing method. The array is mapped to message parts by position, so
            ' its order must match the parameter list. results(0) holds the single return value.
            Dim results() As Object = Me.Invoke("ConsumidorTelefonesObterAgendaTelefonicaGeral", New Object() {NS, Usuario, PWD, Origem, NomePesquisa, Campos, TipoResultado, TimeOut})
            ' Invoke has already thrown on a SOAP fault or a transport error, so reaching this
            ' line means the response was read. The cast does not check the type. If the response
            ' carried no return element, results(0) is Nothing and CType passes Nothing through to
            ' the caller.
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Passes Nothing as userState, so this call cannot be singled out later by CancelAsync.
        ''' </summary>
        Public Overloads Sub ConsumidorTelefonesObterAgendaTelefonicaGeralAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomePesquisa As String, ByVal Campos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            ' Delegates to the full overload below, so only one place wires the callback and
            ' starts the call. A parameter added to the operation has to be added to both
            ' signatures and passed along here.
            Me.ConsumidorTelefonesObterAgendaTelefonicaGeralAsync(NS, Usuario, PWD, Origem, NomePesquisa, Campos, TipoResultado, TimeOut, Nothing)
        End Sub
        
        ''' <summary>
        ''' Returns at once. The outcome arrives through the Completed event, which is raised
        ''' through the synchronization context captured when the call starts; in Windows Forms that
        ''' is the UI thread that started it.
        ''' </summary>
        Public Overloads Sub ConsumidorTelefonesObterAgendaTelefonicaGeralAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomePesquisa As String, ByVal Campos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            ' The callback delegate is created on the first async call and reused by every later
            ' call of this operation. It holds no per-call state; each call is told apart by its
            ' userState.
            If (Me.ConsumidorTelefonesObterAgendaTelefonicaGeralOperationCompleted Is Nothing) Then
                ' AddressOf binds to this instance. The cached delegate therefore always routes
                ' completions of this proxy object to its own handler, never to another Servicos
                ' instance.
                Me.ConsumidorTelefonesObterAgendaTelefonicaGeralOperationCompleted = AddressOf Me.OnConsumidorTelefonesObterAgendaTelefonicaGeralOperationCompleted
            End If
            ' InvokeAsync looks up the metadata of the synchronous method named in this string.
            ' Renaming or removing that method therefore breaks this overload as well. The
            ' argument order must stay identical to the synchronous call.
            Me.InvokeAsync("ConsumidorTelefonesObterAgendaTelefonicaGeral", New Object() {NS, Usuario, PWD, Origem, NomePesquisa, Campos, TipoResultado, TimeOut}, Me.ConsumidorTelefonesObterAgendaTelefonicaGeralOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' InvokeAsync calls this method back when the general phone-book call ends, whether it
        ''' succeeded, failed or was cancelled. It only repackages that outcome into the operation's
        ''' own args type, so subscribers get a typed Result instead of the raw object array.
        ''' </summary>
        Private Sub OnConsumidorTelefonesObterAgendaTelefonicaGeralOperationCompleted(ByVal arg As Object)
            ' The hidden backing delegate of the event is Nothing while no handler is attached. In
            ' that case the outcome of the call, including any error, is dropped without notice.
            If (Not (Me.ConsumidorTelefonesObterAgendaTelefonicaGeralCompletedEvent) Is Nothing) Then
                ' InvokeAsync always passes an InvokeCompletedEventArgs to this callback, so the
                ' cast holds.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The raw results array is handed on unchanged; reading Result on the new args
                ' rethrows Error or reports cancellation.
                RaiseEvent ConsumidorTelefonesObterAgendaTelefonicaGeralCompleted(Me, New ConsumidorTelefonesObterAgendaTelefonicaGeralCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Uses the same document/literal wrapped binding as the general phone book, with its own
        ''' action URI. That URI is sent as SOAPAction on every call of this method, so it must be
        ''' renamed together with the method and the name strings passed to Invoke and InvokeAsync.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.servicos.example/ConsumidorTelefonesObterAgendaTelefonicaMedico", RequestNamespace:="http://www.servicos.example/", ResponseNamespace:="http://www.servicos.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorTelefonesObterAgendaTelefonicaMedico(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal Medico As String, ByVal NomePesquisa As String, ByVal Campos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' Medico is sent fifth, right after Origem. The array must keep that position to match
            ' the signature.
            Dim results() As Object = Me.Invoke("ConsumidorTelefonesObterAgendaTelefonicaMedico", New Object() {NS, Usuario, PWD, Origem, Medico, NomePesquisa, Campos, TipoResultado, TimeOut})
            ' Reads the single return value exactly as the general phone book does. The server's
            ' reply for this operation must therefore also deserialize to ClasseResultado.
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Same contract as the general phone book, with Medico added after Origem.
        ''' </summary>
        Public Overloads Sub ConsumidorTelefonesObterAgendaTelefonicaMedicoAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal Medico As String, ByVal NomePesquisa As String, ByVal Campos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            ' Forwards every argument unchanged, with Medico in fifth place, and adds Nothing as
            ' the userState.
            Me.ConsumidorTelefonesObterAgendaTelefonicaMedicoAsync(NS, Usuario, PWD, Origem, Medico, NomePesquisa, Campos, TipoResultado, TimeOut, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the per-doctor lookup without blocking. Its outcome is raised through
        ''' ConsumidorTelefonesObterAgendaTelefonicaMedicoCompleted, an event separate from the
        ''' general phone book's, so a handler attached to one never receives results of the other.
        ''' </summary>
        Public Overloads Sub ConsumidorTelefonesObterAgendaTelefonicaMedicoAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal Medico As String, ByVal NomePesquisa As String, ByVal Campos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            ' Each of the four operations caches its own completion delegate in its own field.
            ' Their callbacks therefore never cross, even when calls of different operations are
            ' pending at the same time.
            If (Me.ConsumidorTelefonesObterAgendaTelefonicaMedicoOperationCompleted Is Nothing) Then
                Me.ConsumidorTelefonesObterAgendaTelefonicaMedicoOperationCompleted = AddressOf Me.OnConsumidorTelefonesObterAgendaTelefonicaMedicoOperationCompleted
            End If
            ' The name string picks the SOAP metadata of the synchronous Medico method. The
            ' nine-element array must mirror that method's parameters position by position: NS at
            ' index 0, Medico at index 4 and TimeOut at index 8.
            Me.InvokeAsync("ConsumidorTelefonesObterAgendaTelefonicaMedico", New Object() {NS, Usuario, PWD, Origem, Medico, NomePesquisa, Campos, TipoResultado, TimeOut}, Me.ConsumidorTelefonesObterAgendaTelefonicaMedicoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion callback for the per-doctor call. With no subscriber attached, it returns
        ''' without raising anything, so the result and any error of that call go unseen.
        ''' </summary>
        Private Sub OnConsumidorTelefonesObterAgendaTelefonicaMedicoOperationCompleted(ByVal arg As Object)
            ' Reads the hidden backing field of the Completed event. That field stays Nothing
            ' until a handler is added with AddHandler.
            If (Not (Me.ConsumidorTelefonesObterAgendaTelefonicaMedicoCompletedEvent) Is Nothing) Then
                ' This cast relies on InvokeAsync always passing an InvokeCompletedEventArgs. Any
                ' other argument would throw InvalidCastException here, on the thread that runs
                ' the callback.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error, Cancelled and UserState are copied straight from the library's args. The
                ' raw Results array is handed over unchanged, so the typed args see exactly what
                ' InvokeAsync produced.
                RaiseEvent ConsumidorTelefonesObterAgendaTelefonicaMedicoCompleted(Me, New ConsumidorTelefonesObterAgendaTelefonicaMedicoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The action string is split over two lines and joined with &amp;. The two halves form one
        ''' URI, so any edit must keep them joined without added characters.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.servicos.example/ConsumidorTelefonesObterAniversariantesAgendaTelefonicaGe"& _ 
            "ral", RequestNamespace:="http://www.servicos.example/", ResponseNamespace:="http://www.servicos.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorTelefonesObterAniversariantesAgendaTelefonicaGeral(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal DiaMesInicial As String, ByVal DiaMesFinal As String, ByVal Campos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' DiaMesInicial and DiaMesFinal are forwarded as strings unchanged. This client does
            ' no format checking and does not reorder the range.
            Dim results() As Object = Me.Invoke("ConsumidorTelefonesObterAniversariantesAgendaTelefonicaGeral", New Object() {NS, Usuario, PWD, Origem, DiaMesInicial, DiaMesFinal, Campos, TipoResultado, TimeOut})
            ' This client only passes the day-month range on. Which birthdays fall inside it, and
            ' how a range whose end comes before its start is read, is decided by the server
            ' alone.
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing as userState, like the other short overloads.
        ''' </summary>
        Public Overloads Sub ConsumidorTelefonesObterAniversariantesAgendaTelefonicaGeralAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal DiaMesInicial As String, ByVal DiaMesFinal As String, ByVal Campos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            ' DiaMesInicial and DiaMesFinal keep positions 4 and 5 in the forwarded call, the same
            ' positions as in the synchronous signature.
            Me.ConsumidorTelefonesObterAniversariantesAgendaTelefonicaGeralAsync(NS, Usuario, PWD, Origem, DiaMesInicial, DiaMesFinal, Campos, TipoResultado, TimeOut, Nothing)
        End Sub
        
        ''' <summary>
        ''' Same async contract as the other operations; the callback is created once and reused.
        ''' </summary>
        Public Overloads Sub ConsumidorTelefonesObterAniversariantesAgendaTelefonicaGeralAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal DiaMesInicial As String, ByVal DiaMesFinal As String, ByVal Campos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            ' This delegate field belongs to the general birthday operation alone and is
            ' independent of the phone-book and per-doctor fields.
            If (Me.ConsumidorTelefonesObterAniversariantesAgendaTelefonicaGeralOperationCompleted Is Nothing) Then
                Me.ConsumidorTelefonesObterAniversariantesAgendaTelefonicaGeralOperationCompleted = AddressOf Me.OnConsumidorTelefonesObterAniversariantesAgendaTelefonicaGeralOperationCompleted
            End If
            ' The nine items are NS, Usuario, PWD, Origem, DiaMesInicial, DiaMesFinal, Campos,
            ' TipoResultado and TimeOut. Swapping the two day-month strings here would silently
            ' send an inverted range, because both are String and nothing checks them.
            Me.InvokeAsync("ConsumidorTelefonesObterAniversariantesAgendaTelefonicaGeral", New Object() {NS, Usuario, PWD, Origem, DiaMesInicial, DiaMesFinal, Campos, TipoResultado, TimeOut}, Me.ConsumidorTelefonesObterAniversariantesAgendaTelefonicaGeralOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Receives the outcome of the general birthday call and passes it on only when someone
        ''' subscribes to its Completed event.
        ''' </summary>
        Private Sub OnConsumidorTelefonesObterAniversariantesAgendaTelefonicaGeralOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsumidorTelefonesObterAniversariantesAgendaTelefonicaGeralCompletedEvent) Is Nothing) Then
                ' The cast holds for the same reason as in the other callbacks: InvokeAsync
                ' supplies an InvokeCompletedEventArgs.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The userState given when the call started comes back here unchanged. This is how
                ' a handler tells apart several birthday queries that were started with distinct
                ' states.
                RaiseEvent ConsumidorTelefonesObterAniversariantesAgendaTelefonicaGeralCompleted(Me, New ConsumidorTelefonesObterAniversariantesAgendaTelefonicaGeralCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' As above, the split halves join into one action URI that must match the server exactly.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.servicos.example/ConsumidorTelefonesObterAniversariantesAgendaTelefonicaMed"& _ 
            "ico", RequestNamespace:="http://www.servicos.example/", ResponseNamespace:="http://www.servicos.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorTelefonesObterAniversariantesAgendaTelefonicaMedico(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal Medico As String, ByVal DiaMesInicial As String, ByVal DiaMesFinal As String, ByVal Campos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' Medico comes right after Origem and before the day-month range. The order must match
            ' the signature.
            Dim results() As Object = Me.Invoke("ConsumidorTelefonesObterAniversariantesAgendaTelefonicaMedico", New Object() {NS, Usuario, PWD, Origem, Medico, DiaMesInicial, DiaMesFinal, Campos, TipoResultado, TimeOut})
            ' The single return value sits at index 0, as for every operation of this class.
            ' Nothing comes back as Nothing.
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Short overload for the per-doctor birthday query. It passes Nothing as userState.
        ''' </summary>
        Public Overloads Sub ConsumidorTelefonesObterAniversariantesAgendaTelefonicaMedicoAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal Medico As String, ByVal DiaMesInicial As String, ByVal DiaMesFinal As String, ByVal Campos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            ' Every argument goes on in the same order, with Medico fifth, ahead of the day-month
            ' range.
            Me.ConsumidorTelefonesObterAniversariantesAgendaTelefonicaMedicoAsync(NS, Usuario, PWD, Origem, Medico, DiaMesInicial, DiaMesFinal, Campos, TipoResultado, TimeOut, Nothing)
        End Sub
        
        ''' <summary>
        ''' Same async contract; Medico sits between Origem and DiaMesInicial in the array.
        ''' </summary>
        Public Overloads Sub ConsumidorTelefonesObterAniversariantesAgendaTelefonicaMedicoAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal Medico As String, ByVal DiaMesInicial As String, ByVal DiaMesFinal As String, ByVal Campos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            ' Lazily creates the completion delegate for the per-doctor birthday operation. The
            ' field is shared by every later async call of this operation on this instance.
            If (Me.ConsumidorTelefonesObterAniversariantesAgendaTelefonicaMedicoOperationCompleted Is Nothing) Then
                Me.ConsumidorTelefonesObterAniversariantesAgendaTelefonicaMedicoOperationCompleted = AddressOf Me.OnConsumidorTelefonesObterAniversariantesAgendaTelefonicaMedicoOperationCompleted
            End If
            ' Ten items: NS, Usuario, PWD, Origem, Medico, DiaMesInicial, DiaMesFinal, Campos,
            ' TipoResultado, TimeOut. Medico is at index 4 and the range at indexes 5 and 6,
            ' matching the synchronous method.
            Me.InvokeAsync("ConsumidorTelefonesObterAniversariantesAgendaTelefonicaMedico", New Object() {NS, Usuario, PWD, Origem, Medico, DiaMesInicial, DiaMesFinal, Campos, TipoResultado, TimeOut}, Me.ConsumidorTelefonesObterAniversariantesAgendaTelefonicaMedicoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion callback for the per-doctor birthday call. When no handler is attached, the
        ''' outcome is dropped.
        ''' </summary>
        Private Sub OnConsumidorTelefonesObterAniversariantesAgendaTelefonicaMedicoOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsumidorTelefonesObterAniversariantesAgendaTelefonicaMedicoCompletedEvent) Is Nothing) Then
                ' The cast relies on InvokeAsync passing InvokeCompletedEventArgs, as in the other
                ' three callbacks.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Builds the typed args from the library's args field by field, so Error and
                ' Cancelled reach the handler exactly as the base protocol reported them.
                RaiseEvent ConsumidorTelefonesObterAniversariantesAgendaTelefonicaMedicoCompleted(Me, New ConsumidorTelefonesObterAniversariantesAgendaTelefonicaMedicoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The base CancelAsync is protected; Shadows republishes it as Public. Pending calls are
        ''' matched by their userState, so give each call that may need cancelling its own distinct
        ''' state object.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Delegates straight to the base implementation and adds no bookkeeping of its own.
            ' Which calls are still pending is known only to the base class.
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing counts as not local and never reaches the Uri constructor.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return False
            End If
            ' A relative or malformed url makes the Uri constructor throw rather than return
            ' False.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' AndAlso means the host comparison runs only after the port test passes. Both must
            ' hold to return True.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return True
            End If
            Return False
        End Function
        
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.servicos.example/")>  _
    Partial Public Class ClasseResultado
        
        ''' <summary>
        ''' Result record shared by all four operations. XmlSerializer names each element after its
        ''' property, so renaming a property changes the XML and it no longer matches the server. An
        ''' absent Integer element leaves 0; an absent string, array or DataSet leaves Nothing.
        ''' </summary>
        Private statusField As Integer
        
        ''' <summary>
        ''' Kept as the raw integer from the response. This class gives its values no meaning and
        ''' does not compare it with the TipoResultado sent in the request.
        ''' </summary>
        Private tipoResultadoField As Integer
        
        ''' <summary>
        ''' Resultado, ResultadoByteArray and ResultadoDataSet are independent fields. Nothing here
        ''' forces exactly one of them to be filled, so a reader has to test each one for Nothing.
        ''' </summary>
        Private resultadoField As String
        
        Private resultadoByteArrayField() As Byte
        
        Private resultadoDataSetField As System.Data.DataSet
        
        ''' <summary>
        ''' XmlSerializer reads and writes this value through the public Get/Set pair. The matching
        ''' element is Status in the type's XML namespace.
        ''' </summary>
        Public Property Status() As Integer
            Get
                Return Me.statusField
            End Get
            Set
                Me.statusField = value
            End Set
        End Property
        
        Public Property TipoResultado() As Integer
            Get
                Return Me.tipoResultadoField
            End Get
            Set
                Me.tipoResultadoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' A Nothing string is left out of the XML, while an empty string is written as an empty
        ''' element and read back as an empty string. Nothing and "" therefore stay distinct in
        ''' transit.
        ''' </summary>
        Public Property Resultado() As String
            Get
                Return Me.resultadoField
            End Get
            Set
                Me.resultadoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The bytes travel as Base64 text inside the element. Nothing omits the element, and an
        ''' absent element yields Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")>  _
        Public Property ResultadoByteArray() As Byte()
            Get
                Return Me.resultadoByteArrayField
            End Get
            Set
                Me.resultadoByteArrayField = value
            End Set
        End Property
        
        ''' <summary>
        ''' A DataSet writes its own schema alongside its rows. The receiver rebuilds the tables
        ''' from that schema rather than from a fixed layout.
        ''' </summary>
        Public Property ResultadoDataSet() As System.Data.DataSet
            Get
                Return Me.resultadoDataSetField
            End Get
            Set
                ' The setter stores the DataSet reference as given, without copying it. Later
                ' changes to its tables made through another reference also show through this
                ' property.
                Me.resultadoDataSetField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.servicos.example/")>  _
    Partial Public Class ClasseInformacoes
        
        ''' <summary>
        ''' Status and MsgStatus travel beside nested ClasseCliente and ClasseUsuario records.
        ''' Either nested record is Nothing when its element is absent.
        ''' </summary>
        Private statusField As Integer
        
        Private msgStatusField As String
        
        Private clienteField As ClasseCliente
        
        Private usuarioField As ClasseUsuario
        
        ''' <summary>
        ''' An Integer here, while MsgStatus carries the accompanying text. The two are set
        ''' independently, and nothing in this class links a status value to a message.
        ''' </summary>
        Public Property Status() As Integer
            Get
                Return Me.statusField
            End Get
            Set
                Me.statusField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Same serialization rule as other strings: Nothing leaves the element out, and "" is sent
        ''' as an empty element.
        ''' </summary>
        Public Property MsgStatus() As String
            Get
                Return Me.msgStatusField
            End Get
            Set
                Me.msgStatusField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The setter keeps the reference, not a copy. Editing the ClasseCliente through any other
        ''' reference also changes what this record serializes.
        ''' </summary>
        Public Property Cliente() As ClasseCliente
            Get
                Return Me.clienteField
            End Get
            Set
                Me.clienteField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Serialized as a nested element holding all ClasseUsuario fields. Setting Nothing leaves
        ''' the whole subtree out of the XML.
        ''' </summary>
        Public Property Usuario() As ClasseUsuario
            Get
                Return Me.usuarioField
            End Get
            Set
                Me.usuarioField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.servicos.example/")>  _
    Partial Public Class ClasseCliente
        
        ''' <summary>
        ''' Client record. Element names follow the property names, so renaming a property breaks
        ''' matching with the server. Absent Integer, Double and Boolean elements leave 0 or False,
        ''' which cannot be told apart from sent zeros.
        ''' </summary>
        Private nsField As String
        
        Private nomeClienteField As String
        
        Private enderecoField As String
        
        Private cEPField As String
        
        Private nomeCALROLIAField As String
        
        Private fone1Field As String
        
        Private fone2Field As String
        
        Private emailField As String
        
        Private geoLocalizacaoField As String
        
        ''' <summary>
        ''' Status is a String here, unlike the Integer Status of ClasseResultado and
        ''' ClasseInformacoes. Code comparing the two must not assume one type.
        ''' </summary>
        Private statusField As String
        
        Private tipoClienteField As Integer
        
        Private tipoDorreVexField As Integer
        
        Private listaUsuariosField As String
        
        Private statusFinanceiroField As String
        
        ''' <summary>
        ''' Every Date field left absent in the XML stays at Date.MinValue. That is
        ''' indistinguishable from a minimum date actually sent by the server.
        ''' </summary>
        Private dataHoraUltimoAcessoUsuarioField As Date
        
        Private dataHoraUltimoAcessoConsumidorField As Date
        
        Private dataHoraUltimaTarefaField As Date
        
        Private dataHoraUltimoProcessamentoField As Date
        
        Private dataHoraUltimaAutenticacaoCalroliaField As Date
        
        Private totalTarefasRecebidasField As Integer
        
        Private totalTarefasProcessadasField As Integer
        
        ''' <summary>
        ''' Double, unlike the Integer counters beside it. Fractional values survive serialization.
        ''' </summary>
        Private maiorTempoProcessamentoTarefaField As Double
        
        Private versaoDorreVexField As String
        
        Private dataHora1oAcessoDorreVexField As Date
        
        Private dataHora1oAcessoConsumidorField As Date
        
        Private dataFimDeglustacaoField As Date
        
        Private infoClienteField As String
        
        Private statusRetornoField As Integer
        
        Private msgRetornoField As String
        
        Private pendenciaFinanceiroField As Boolean
        
        Private tipoUsuarioAtualField As Integer
        
        Private permissoesUsuarioAtualField As String
        
        Private cidadeField As String
        
        Private ufField As String
        
        ''' <summary>
        ''' Serialized as a wrapper element holding ClasseUsuario children. It is Nothing when the
        ''' wrapper is absent and a zero-length array when the wrapper is empty.
        ''' </summary>
        Private medicosListField() As ClasseUsuario
        
        Private contratoGeralField As Boolean
        
        Private contratosIndividuaisField As String
        
        Private listaAgendasConfigField As String
        
        Private assinanteField As Boolean
        
        Private codClienteField As Integer
        
        Private codRevendaField As Integer
        
        Private usaSMSField As Boolean
        
        Private smsApiKeyField As String
        
        Private smsUsuarioField As String
        
        Private smsProviderField As String
        
        Private versaoDoctorsField As String
        
        Private extraInfosField As String
        
        ''' <summary>
        ''' Carried as a String. This class applies no trimming or formatting, so the value goes to
        ''' and from the XML exactly as set.
        ''' </summary>
        Public Property NS() As String
            Get
                Return Me.nsField
            End Get
            Set
                Me.nsField = value
            End Set
        End Property
        
        Public Property NomeCliente() As String
            Get
                Return Me.nomeClienteField
            End Get
            Set
                Me.nomeClienteField = value
            End Set
        End Property
        
        Public Property Endereco() As String
            Get
                Return Me.enderecoField
            End Get
            Set
                Me.enderecoField = value
            End Set
        End Property
        
        Public Property CEP() As String
            Get
                Return Me.cEPField
            End Get
            Set
                Me.cEPField = value
            End Set
        End Property
        
        Public Property NomeCALROLIA() As String
            Get
                Return Me.nomeCALROLIAField
            End Get
            Set
                Me.nomeCALROLIAField = value
            End Set
        End Property
        
        Public Property Fone1() As String
            Get
                Return Me.fone1Field
            End Get
            Set
                Me.fone1Field = value
            End Set
        End Property
        
        Public Property Fone2() As String
            Get
                Return Me.fone2Field
            End Get
            Set
                Me.fone2Field = value
            End Set
        End Property
        
        Public Property Email() As String
            Get
                Return Me.emailField
            End Get
            Set
                Me.emailField = value
            End Set
        End Property
        
        Public Property GeoLocalizacao() As String
            Get
                Return Me.geoLocalizacaoField
            End Get
            Set
                Me.geoLocalizacaoField = value
            End Set
        End Property
        
        Public Property Status() As String
            Get
                Return Me.statusField
            End Get
            Set
                Me.statusField = value
            End Set
        End Property
        
        Public Property TipoCliente() As Integer
            Get
                Return Me.tipoClienteField
            End Get
            Set
                Me.tipoClienteField = value
            End Set
        End Property
        
        Public Property TipoDorreVex() As Integer
            Get
                Return Me.tipoDorreVexField
            End Get
            Set
                Me.tipoDorreVexField = value
            End Set
        End Property
        
        ''' <summary>
        ''' A single String. This class never splits or parses it, so whatever list format it holds
        ''' is read and written elsewhere.
        ''' </summary>
        Public Property ListaUsuarios() As String
            Get
                Return Me.listaUsuariosField
            End Get
            Set
                Me.listaUsuariosField = value
            End Set
        End Property
        
        Public Property StatusFinanceiro() As String
            Get
                Return Me.statusFinanceiroField
            End Get
            Set
                Me.statusFinanceiroField = value
            End Set
        End Property
        
        Public Property DataHoraUltimoAcessoUsuario() As Date
            Get
                Return Me.dataHoraUltimoAcessoUsuarioField
            End Get
            Set
                Me.dataHoraUltimoAcessoUsuarioField = value
            End Set
        End Property
        
        Public Property DataHoraUltimoAcessoConsumidor() As Date
            Get
                Return Me.dataHoraUltimoAcessoConsumidorField
            End Get
            Set
                Me.dataHoraUltimoAcessoConsumidorField = value
            End Set
        End Property
        
        Public Property DataHoraUltimaTarefa() As Date
            Get
                Return Me.dataHoraUltimaTarefaField
            End Get
            Set
                Me.dataHoraUltimaTarefaField = value
            End Set
        End Property
        
        Public Property DataHoraUltimoProcessamento() As Date
            Get
                Return Me.dataHoraUltimoProcessamentoField
            End Get
            Set
                Me.dataHoraUltimoProcessamentoField = value
            End Set
        End Property
        
        Public Property DataHoraUltimaAutenticacaoCalrolia() As Date
            Get
                Return Me.dataHoraUltimaAutenticacaoCalroliaField
            End Get
            Set
                Me.dataHoraUltimaAutenticacaoCalroliaField = value
            End Set
        End Property
        
        Public Property TotalTarefasRecebidas() As Integer
            Get
                Return Me.totalTarefasRecebidasField
            End Get
            Set
                Me.totalTarefasRecebidasField = value
            End Set
        End Property
        
        Public Property TotalTarefasProcessadas() As Integer
            Get
                Return Me.totalTarefasProcessadasField
            End Get
            Set
                Me.totalTarefasProcessadasField = value
            End Set
        End Property
        
        ''' <summary>
        ''' XmlSerializer writes numbers through invariant XML formatting. A value such as 1.5 is
        ''' sent with a dot whatever the machine's culture, and reads back the same way.
        ''' </summary>
        Public Property MaiorTempoProcessamentoTarefa() As Double
            Get
                Return Me.maiorTempoProcessamentoTarefaField
            End Get
            Set
                Me.maiorTempoProcessamentoTarefaField = value
            End Set
        End Property
        
        Public Property VersaoDorreVex() As String
            Get
                Return Me.versaoDorreVexField
            End Get
            Set
                Me.versaoDorreVexField = value
            End Set
        End Property
        
        Public Property DataHora1oAcessoDorreVex() As Date
            Get
                Return Me.dataHora1oAcessoDorreVexField
            End Get
            Set
                Me.dataHora1oAcessoDorreVexField = value
            End Set
        End Property
        
        Public Property DataHora1oAcessoConsumidor() As Date
            Get
                Return Me.dataHora1oAcessoConsumidorField
            End Get
            Set
                Me.dataHora1oAcessoConsumidorField = value
            End Set
        End Property
        
        Public Property DataFimDeglustacao() As Date
            Get
                Return Me.dataFimDeglustacaoField
            End Get
            Set
                Me.dataFimDeglustacaoField = value
            End Set
        End Property
        
        Public Property InfoCliente() As String
            Get
                Return Me.infoClienteField
            End Get
            Set
                Me.infoClienteField = value
            End Set
        End Property
        
        Public Property StatusRetorno() As Integer
            Get
                Return Me.statusRetornoField
            End Get
            Set
                Me.statusRetornoField = value
            End Set
        End Property
        
        Public Property MsgRetorno() As String
            Get
                Return Me.msgRetornoField
            End Get
            Set
                Me.msgRetornoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Written as the XML literal true or false, independent of culture. Like the other Boolean
        ''' fields, it cannot show whether the element was actually sent.
        ''' </summary>
        Public Property PendenciaFinanceiro() As Boolean
            Get
                Return Me.pendenciaFinanceiroField
            End Get
            Set
                Me.pendenciaFinanceiroField = value
            End Set
        End Property
        
        Public Property TipoUsuarioAtual() As Integer
            Get
                Return Me.tipoUsuarioAtualField
            End Get
            Set
                Me.tipoUsuarioAtualField = value
            End Set
        End Property
        
        Public Property PermissoesUsuarioAtual() As String
            Get
                Return Me.permissoesUsuarioAtualField
            End Get
            Set
                Me.permissoesUsuarioAtualField = value
            End Set
        End Property
        
        Public Property Cidade() As String
            Get
                Return Me.cidadeField
            End Get
            Set
                Me.cidadeField = value
            End Set
        End Property
        
        Public Property UF() As String
            Get
                Return Me.ufField
            End Get
            Set
                Me.ufField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The getter hands out the stored array itself. Replacing an element of the returned array
        ''' changes this record without going through the setter.
        ''' </summary>
        Public Property MedicosList() As ClasseUsuario()
            Get
                Return Me.medicosListField
            End Get
            Set
                Me.medicosListField = value
            End Set
        End Property
        
        ''' <summary>
        ''' A plain Boolean beside the ContratosIndividuais string. No rule in this class keeps the
        ''' two consistent.
        ''' </summary>
        Public Property ContratoGeral() As Boolean
            Get
                Return Me.contratoGeralField
            End Get
            Set
                Me.contratoGeralField = value
            End Set
        End Property
        
        Public Property ContratosIndividuais() As String
            Get
                Return Me.contratosIndividuaisField
            End Get
            Set
                Me.contratosIndividuaisField = value
            End Set
        End Property
        
        ''' <summary>
        ''' A single String, not split or checked here, like the other list-named strings of this
        ''' record.
        ''' </summary>
        Public Property ListaAgendasConfig() As String
            Get
                Return Me.listaAgendasConfigField
            End Get
            Set
                Me.listaAgendasConfigField = value
            End Set
        End Property
        
        Public Property Assinante() As Boolean
            Get
                Return Me.assinanteField
            End Get
            Set
                Me.assinanteField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Integers, unlike the String NS. An absent element leaves 0, which this class does not
        ''' mark as missing.
        ''' </summary>
        Public Property CodCliente() As Integer
            Get
                Return Me.codClienteField
            End Get
            Set
                Me.codClienteField = value
            End Set
        End Property
        
        Public Property CodRevenda() As Integer
            Get
                Return Me.codRevendaField
            End Get
            Set
                Me.codRevendaField = value
            End Set
        End Property
        
        Public Property UsaSMS() As Boolean
            Get
                Return Me.usaSMSField
            End Get
            Set
                Me.usaSMSField = value
            End Set
        End Property
        
        Public Property SmsApiKey() As String
            Get
                Return Me.smsApiKeyField
            End Get
            Set
                Me.smsApiKeyField = value
            End Set
        End Property
        
        Public Property SmsUsuario() As String
            Get
                Return Me.smsUsuarioField
            End Get
            Set
                Me.smsUsuarioField = value
            End Set
        End Property
        
        Public Property SmsProvider() As String
            Get
                Return Me.smsProviderField
            End Get
            Set
                Me.smsProviderField = value
            End Set
        End Property
        
        Public Property VersaoDoctors() As String
            Get
                Return Me.versaoDoctorsField
            End Get
            Set
                Me.versaoDoctorsField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Free-form String with no structure enforced in this class. ClasseUsuario has a property
        ''' with the same name that is serialized independently.
        ''' </summary>
        Public Property ExtraInfos() As String
            Get
                Return Me.extraInfosField
            End Get
            Set
                Me.extraInfosField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.servicos.example/")>  _
    Partial Public Class ClasseUsuario
        
        ''' <summary>
        ''' User record. Codigo is a String, while CodMedico and CodEspecialidade are Integers; an
        ''' absent Integer element leaves 0.
        ''' </summary>
        Private codigoField As String
        
        Private nomeField As String
        
        Private sexoField As String
        
        Private permissoesDoctorsField As String
        
        Private permissoesDorviNexField As String
        
        Private administradorField As Boolean
        
        Private medicoField As Boolean
        
        Private codMedicoField As Integer
        
        Private especialidadeField As String
        
        Private codEspecialidadeField As Integer
        
        Private cRMField As String
        
        Private compartilhaMedicamentosField As Boolean
        
        Private compartilhaBibliotecaField As Boolean
        
        Private compartilhaTelefonesField As Boolean
        
        Private compartilhaProcedimentosField As Boolean
        
        Private compartilhaCIDField As Boolean
        
        Private compartilhaElementosHistoricoField As Boolean
        
        Private listaFormatoHistoricoField As String
        
        Private listaFormatoClinicaField As String
        
        Private extraInfosField As String
        
        ''' <summary>
        ''' A String, so leading zeros or letters survive as sent. This differs from the Integer
        ''' CodMedico and CodEspecialidade fields of the same record.
        ''' </summary>
        Public Property Codigo() As String
            Get
                Return Me.codigoField
            End Get
            Set
                Me.codigoField = value
            End Set
        End Property
        
        Public Property Nome() As String
            Get
                Return Me.nomeField
            End Get
            Set
                Me.nomeField = value
            End Set
        End Property
        
        Public Property Sexo() As String
            Get
                Return Me.sexoField
            End Get
            Set
                Me.sexoField = value
            End Set
        End Property
        
        Public Property PermissoesDoctors() As String
            Get
                Return Me.permissoesDoctorsField
            End Get
            Set
                Me.permissoesDoctorsField = value
            End Set
        End Property
        
        Public Property PermissoesDorviNex() As String
            Get
                Return Me.permissoesDorviNexField
            End Get
            Set
                Me.permissoesDorviNexField = value
            End Set
        End Property
        
        Public Property Administrador() As Boolean
            Get
                Return Me.administradorField
            End Get
            Set
                Me.administradorField = value
            End Set
        End Property
        
        ''' <summary>
        ''' A Boolean flag stored independently of CodMedico. This class does not require CodMedico
        ''' to be set when Medico is True.
        ''' </summary>
        Public Property Medico() As Boolean
            Get
                Return Me.medicoField
            End Get
            Set
                Me.medicoField = value
            End Set
        End Property
        
        Public Property CodMedico() As Integer
            Get
                Return Me.codMedicoField
            End Get
            Set
                Me.codMedicoField = value
            End Set
        End Property
        
        Public Property Especialidade() As String
            Get
                Return Me.especialidadeField
            End Get
            Set
                Me.especialidadeField = value
            End Set
        End Property
        
        Public Property CodEspecialidade() As Integer
            Get
                Return Me.codEspecialidadeField
            End Get
            Set
                Me.codEspecialidadeField = value
            End Set
        End Property
        
        Public Property CRM() As String
            Get
                Return Me.cRMField
            End Get
            Set
                Me.cRMField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Each Compartilha flag is a separate Boolean element. The class enforces no combination
        ''' among them.
        ''' </summary>
        Public Property CompartilhaMedicamentos() As Boolean
            Get
                Return Me.compartilhaMedicamentosField
            End Get
            Set
                Me.compartilhaMedicamentosField = value
            End Set
        End Property
        
        Public Property CompartilhaBiblioteca() As Boolean
            Get
                Return Me.compartilhaBibliotecaField
            End Get
            Set
                Me.compartilhaBibliotecaField = value
            End Set
        End Property
        
        Public Property CompartilhaTelefones() As Boolean
            Get
                Return Me.compartilhaTelefonesField
            End Get
            Set
                Me.compartilhaTelefonesField = value
            End Set
        End Property
        
        Public Property CompartilhaProcedimentos() As Boolean
            Get
                Return Me.compartilhaProcedimentosField
            End Get
            Set
                Me.compartilhaProcedimentosField = value
            End Set
        End Property
        
        Public Property CompartilhaCID() As Boolean
            Get
                Return Me.compartilhaCIDField
            End Get
            Set
                Me.compartilhaCIDField = value
            End Set
        End Property
        
        Public Property CompartilhaElementosHistorico() As Boolean
            Get
                Return Me.compartilhaElementosHistoricoField
            End Get
            Set
                Me.compartilhaElementosHistoricoField = value
            End Set
        End Property
        
        Public Property ListaFormatoHistorico() As String
            Get
                Return Me.listaFormatoHistoricoField
            End Get
            Set
                Me.listaFormatoHistoricoField = value
            End Set
        End Property
        
        Public Property ListaFormatoClinica() As String
            Get
                Return Me.listaFormatoClinicaField
            End Get
            Set
                Me.listaFormatoClinicaField = value
            End Set
        End Property
        
        Public Property ExtraInfos() As String
            Get
                Return Me.extraInfosField
            End Get
            Set
                Me.extraInfosField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.servicos.example/")>  _
    Partial Public Class ClasseTarefa
        
        ''' <summary>
        ''' Task record. An absent Protocolo element leaves 0; absent string elements leave Nothing.
        ''' </summary>
        Private protocoloField As Integer
        
        Private usuarioField As String
        
        Private tipoComandoField As String
        
        Private comandoField As String
        
        Private parametrosField As String
        
        ''' <summary>
        ''' An Integer, while every other field of the task is a String. It is the only numeric key
        ''' this record carries.
        ''' </summary>
        Public Property Protocolo() As Integer
            Get
                Return Me.protocoloField
            End Get
            Set
                Me.protocoloField = value
            End Set
        End Property
        
        Public Property Usuario() As String
            Get
                Return Me.usuarioField
            End Get
            Set
                Me.usuarioField = value
            End Set
        End Property
        
        Public Property TipoComando() As String
            Get
                Return Me.tipoComandoField
            End Get
            Set
                Me.tipoComandoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Stored as an unparsed String, as are TipoComando and Parametros. This class does not
        ''' read or validate their contents.
        ''' </summary>
        Public Property Comando() As String
            Get
                Return Me.comandoField
            End Get
            Set
                Me.comandoField = value
            End Set
        End Property
        
        Public Property Parametros() As String
            Get
                Return Me.parametrosField
            End Get
            Set
                Me.parametrosField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorGeralPossuiAPIWhatsappCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the raw results array from the async call; element 0 is the ClasseResultado.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only this assembly creates these args. The base class keeps exception,
        ''' cancelled and userState for Error, Cancelled and UserState.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Handing exception, cancelled and userState to the base constructor lets
            ' RaiseExceptionIfNecessary inside Result see whether the call failed or was
            ' cancelled.
            MyBase.New(exception, cancelled, userState)
            ' Keeps the array reference as given, with no copy and no check. A Nothing array
            ' therefore fails only later, when Result indexes it.
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' The only public way to the typed value. The array itself stays private, so every read
        ''' goes through the error and cancellation check first.
        ''' </summary>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' If the call failed, this throws a TargetInvocationException wrapping Error; if
                ' it was cancelled, it throws an InvalidOperationException. Handlers should check
                ' Error and Cancelled before reading Result.
                Me.RaiseExceptionIfNecessary
                ' Reached only when the call neither failed nor was cancelled. The cast expects
                ' element 0 to be a ClasseResultado or Nothing.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorHistoricoAnexarImagemExCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the raw results array from the async call; element 0 is the ClasseResultado.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Same construction as the other args class: the base constructor keeps the outcome state,
        ''' and this type keeps only the raw results.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' The array is stored without copying. Its element 0 is read only when Result is
            ' requested.
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Typed view over element 0 of the stored results.
        ''' </summary>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' Throws in the same cases as the other args class, so check Error and Cancelled
                ' before reading Result.
                Me.RaiseExceptionIfNecessary
                ' Runs only after RaiseExceptionIfNecessary has let the call through. A Nothing
                ' element comes back as Nothing.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class
End Namespace
