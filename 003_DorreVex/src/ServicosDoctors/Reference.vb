' Carries the outcome of asynchronous web service calls back to their completion handlers. Each
' class wraps the object array produced by one call, and passes the error, the cancellation flag
' and the caller's state object to the AsyncCompletedEventArgs base. Each class is built through
' its Friend constructor and then read through Result, which checks the base state before
' returning element 0 of the array. Thirty-seven classes type that element as ClasseResultado, and
' three (the GetTodasAgendas, GetByFilters and GetAgendasByNS ones) type it as String. Handlers
' should inspect Error and Cancelled before touching Result, since Result throws in either case.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace ServicosDoctors
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorNuvemObterEspacoLivreDataCenterCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw reply from the call; Result reads element 0 and nothing else from it.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend scope means only code in this assembly can create these objects; code outside it
        ''' can only receive and read them.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Hands exception, cancelled and userState to the base, which exposes them as Error,
            ' Cancelled and UserState; VB requires this base call to be the constructor's first
            ' statement.
            MyBase.New(exception, cancelled, userState)
            ' Stores the array reference without checking it, so a Nothing or empty array goes
            ' unnoticed until Result indexes it.
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Typed, read-only view of the reply; nothing is cached, so every read repeats the status
        ''' check and the cast.
        ''' </summary>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' Throws before any indexing when the call failed or was cancelled: a non-null
                ' Error comes back wrapped in a TargetInvocationException, and Cancelled raises
                ' InvalidOperationException.
                Me.RaiseExceptionIfNecessary
                ' Example: results = {r}, Error Nothing, Cancelled False gives r back; Nothing in
                ' element 0 yields Nothing, while an element of another type throws
                ' InvalidCastException.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorNuvemObterListaArquivosCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Same layout as the other result classes: the reply array from the finished call, of
        ''' which Result uses index 0.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' Kept as given; by this point exception, cancelled and userState already live in the
            ' base object.
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' Ordering matters: checking first means a failed call reports its own Error
                ' rather than a NullReferenceException from a missing array.
                Me.RaiseExceptionIfNecessary
                ' Casts the first reply element to ClasseResultado; a results of Nothing throws
                ' NullReferenceException and a zero-length array throws IndexOutOfRangeException.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorNuvemObterArquivoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' userState is stored untouched by the base and comes back as UserState, letting a handler
        ''' tell apart several outstanding calls of the same operation.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' Cancelled takes effect even when results holds a value: a cancelled call with
                ' results = {r} still throws instead of returning r.
                Me.RaiseExceptionIfNecessary
                ' No conversion beyond the reference cast is attempted, so the element must
                ' already be a ClasseResultado or Nothing.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorNuvemEliminarArquivoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Private; Result gives the checked, typed access to it.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The exception passed here is what later makes Result throw; Result reaches the array
            ' only when exception is Nothing and cancelled is False.
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' Reading Error directly gives the original exception, whereas this check rethrows
                ' it wrapped, so handlers that want the raw exception should read Error.
                Me.RaiseExceptionIfNecessary
                ' Returns element 0 as is, without any copy of the object.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorNuvemCopiarArquivoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Both failure signals, exception and cancelled, are recorded even when results also
            ' carries data, and Result lets neither pass.
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' Worked case: Error = e and results = {r}; Result throws
                ' TargetInvocationException with InnerException e, and r is never returned.
                Me.RaiseExceptionIfNecessary
                ' Returns Nothing when the call succeeded with an empty reply element, so callers
                ' still need a Nothing check after a successful read.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorNuvemRenomearArquivoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Declared as Object() because the reply elements are untyped until Result casts the one
        ''' it uses.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Leaves all status bookkeeping to AsyncCompletedEventArgs; this class adds only the
            ' reply array.
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' Because the check runs on each read and the base status values do not change
                ' after construction, catching its exception and reading Result again throws
                ' again.
                Me.RaiseExceptionIfNecessary
                ' Element 0 is the whole reply for this class; a reply of any other shape fails
                ' here at the index or the cast.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorNuvemCriarPastaCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the reply array exactly as received; its length is not checked in this class.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' cancelled True with exception Nothing still makes Result throw, through
            ' InvalidOperationException rather than TargetInvocationException.
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' Without this guard, a failed call would hand back whatever element 0 held, or
                ' fail on a missing array.
                Me.RaiseExceptionIfNecessary
                ' Example: results = {Nothing}, with no error and no cancellation; Result returns
                ' Nothing without throwing.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorNuvemCompartilharPastaCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Takes four values in the same order as every other constructor here: reply array, error,
        ''' cancellation flag, caller state.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' No copy is made, so a change to the passed array by its owner after this point would
            ' show through Result.
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' Runs before the cast, so an error never surfaces as InvalidCastException when
                ' the reply is absent or malformed.
                Me.RaiseExceptionIfNecessary
                ' A successful call yields results(0) typed as ClasseResultado; Result ignores any
                ' extra elements.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorPacienteObterPacienteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' When exception and cancelled are both set, the base check reports the exception, so
        ''' cancellation is then visible only through Cancelled.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ClasseResultado
            Get
                Me.RaiseExceptionIfNecessary
                ' Worked case: results = {r, x} of length 2 returns r, and x is not looked at.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorPacienteObterPacienteNomeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Object array rather than a typed field, because the typing happens only at the cast in
        ''' Result.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' A handler that reads Error and Cancelled first can avoid this throw; reading
                ' Result blindly on a failed call raises the exception inside the handler.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorPacienteObterPacienteCodigoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Friend scope: code outside this assembly can read instances but cannot create them.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ClasseResultado
            Get
                Me.RaiseExceptionIfNecessary
                ' Nothing in results(0) passes the cast as Nothing; a value of another class
                ' raises InvalidCastException here, after the status check has passed.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorPacienteObterImagemPacienteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' The constructor does no checks of its own, so all validation of the reply waits
            ' until Result.
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' The exception thrown here is a new one on each read, but its InnerException is
                ' the same Error object every time.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorPacienteObterImagemFichaPacienteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Object() holds whatever the call produced; Result applies the type only to element 0.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' With Error Nothing and Cancelled True, this throws InvalidOperationException and
                ' the line below does not run.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorPacienteObterImagemPrincipalFichaPacienteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' The userState passed in is whatever object the caller supplied; it is neither inspected
        ''' nor required to be non-null.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ClasseResultado
            Get
                Me.RaiseExceptionIfNecessary
                ' Returns the element by reference, so a handler that changes the returned
                ' ClasseResultado changes the object held in the array.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorPacienteObterListaImagensFichaPacienteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base constructor keeps the three status values in read-only form, so they cannot
            ' change after this line.
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' Guards the index below: an absent array on a failed call is reported as the
                ' call's own failure, not as a NullReferenceException.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorPacienteObterListaImagensPacienteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Result looks at index 0 only; a longer array is accepted and its tail is not read.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ClasseResultado
            Get
                Me.RaiseExceptionIfNecessary
                ' A zero-length results with no error and no cancellation throws
                ' IndexOutOfRangeException here.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorPacienteEnviarImagemPacienteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' After the leading results array, the parameter order matches the base constructor;
        ''' results is the one value this class keeps itself.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' Example: Error = e and results = Nothing; this line throws
                ' TargetInvocationException with InnerException e, so the Nothing array is never
                ' indexed.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorPacienteEnviarImagemFichaPacienteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' Reference assignment only: the caller's array and this field are the same object.
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ClasseResultado
            Get
                Me.RaiseExceptionIfNecessary
                ' Reply typed as ClasseResultado like most classes in this file; the cast does not
                ' inspect the object's contents.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorPacienteAutocompleteNomePacienteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Held as an untyped array; its first element becomes this class's Result value.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' No caching: each access repeats this check against the stored Error and
                ' Cancelled values.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorPacienteAdicionarObservacaoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' All three status arguments are forwarded unchanged to AsyncCompletedEventArgs.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ClasseResultado
            Get
                Me.RaiseExceptionIfNecessary
                ' Worked case: Error Nothing, Cancelled False, results = {Nothing}; Result returns
                ' Nothing, so a successful read still needs a Nothing test.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorPacienteInsertUpdatePacienteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Object() lets one layout serve every reply type; this class reads element 0 as
        ''' ClasseResultado.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' If both exception and cancelled were given, this throws
                ' TargetInvocationException, since the error is checked before the cancellation
                ' flag.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorReceitaObterArquivoRCECompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Friend constructor: outside the assembly, the only way to get an instance is to receive
        ''' one.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ClasseResultado
            Get
                Me.RaiseExceptionIfNecessary
                ' An element of a type other than ClasseResultado fails here with
                ' InvalidCastException even though the call itself succeeded.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorReceitaObterConfiguracaoReceitaCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' The array is not copied, so whoever owns it can still change element 0 before Result
            ' is read.
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' Catching this and calling Result again rethrows, because Error and Cancelled are
                ' fixed at construction.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorReceitaSetarTipoListaRemedioCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Status and caller state go to the base; only the reply array stays in this class.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ClasseResultado
            Get
                Me.RaiseExceptionIfNecessary
                ' Returns the first reply element as ClasseResultado; for a well-formed reply this
                ' is the whole result.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorReceitaObterTipoListaRemedioCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Reply from the finished call, held until Result is read; its length and element types
        ''' are not validated in this class.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' To get the original exception instead of its TargetInvocationException wrapper,
                ' read Error rather than catching the exception from this line.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorReceitaObterListaMedicamentosCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' userState lets one handler serve several outstanding calls, since each completion
        ''' carries back its own state object.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ClasseResultado
            Get
                Me.RaiseExceptionIfNecessary
                ' A results of Nothing with no error and no cancellation throws
                ' NullReferenceException at this index.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorReceitaObterDetalheMedicamentoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' Stored as received; Nothing is accepted here and only fails when Result indexes it.
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' Keeps a cancelled call from returning data: InvalidOperationException is raised
                ' whenever Cancelled is True and Error is Nothing.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorReceitaObterCabecalhoOuRodapeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' The leading results argument is the only one this class keeps; the other three live in
        ''' the base object.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ClasseResultado
            Get
                Me.RaiseExceptionIfNecessary
                ' Example: results = {r}; the first read returns r, and so does every later read
                ' while the array stays the same.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorAnexosSalvarArquivoAnexoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Untyped storage for the reply; Result types element 0 on each read rather than once at
        ''' construction.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' The guard comes first and the index second; reversing them would let a failed
                ' call with no reply end in NullReferenceException instead of its real error.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorAnexosObterCodigoPDFCriadoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Nothing is validated on the way in; exception Nothing with cancelled False is the
        ''' successful case.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ClasseResultado
            Get
                Me.RaiseExceptionIfNecessary
                ' A reference cast only: a ClasseResultado or Nothing passes, and anything else
                ' throws InvalidCastException.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorAnexosUpdateAnexoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Like the other constructors here, it calls the base first, as VB requires, and then
        ''' stores the reply array.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ClasseResultado
            Get
                Me.RaiseExceptionIfNecessary
                ' Returns element 0; Result does not read any higher indexes.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorAnexosSalvarArquivoAnexoExCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' Shares the caller's array reference and keeps it for Result.
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' A successful call passes straight through this check; only a non-null Error or a
                ' True Cancelled makes it throw.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorAnexosObterAnexosByFiterDataCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' A cancellation recorded here stays visible through the base Cancelled property even
        ''' though Result throws for it.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ClasseResultado
            Get
                Me.RaiseExceptionIfNecessary
                ' Zero-length or Nothing results on a successful call fail here, after the status
                ' check has already passed.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorSMSColocarSMSFilaPendentesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Reply array whose first element Result returns.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' Same guard as the other classes: an error comes back wrapped in
                ' TargetInvocationException, and a cancellation as InvalidOperationException.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class CalroliaApiAgOnlineGetDadosClienteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' The constructor has the same shape as the others; between classes, only the type that
        ''' Result casts to differs.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ClasseResultado
            Get
                Me.RaiseExceptionIfNecessary
                ' Typed as ClasseResultado; the next class is the first here to return String
                ' instead.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class CalroliaApiAgOnlineGetTodasAgendasCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Read-only String view of the reply, unlike most classes here, which expose
        ''' ClasseResultado.
        ''' </summary>
        Public ReadOnly Property Result() As String
            Get
                ' The status check is the same as for the ClasseResultado replies; a String reply
                ' changes nothing about when Result throws.
                Me.RaiseExceptionIfNecessary
                ' CType from Object to String goes through the VB runtime string conversion: a
                ' String element comes back as is, Nothing stays Nothing, and a value with no
                ' string conversion raises InvalidCastException.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class CalroliaApiAgOnlineGetAgendaEspecificaCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' exception, cancelled and userState come back as Error, Cancelled and UserState on the
        ''' base.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' Runs before the cast, so a failed call throws its wrapped Error rather than an
                ' InvalidCastException from an unexpected element.
                Me.RaiseExceptionIfNecessary
                ' Back to ClasseResultado after the String-typed class above; results(0) must be
                ' that type or Nothing.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class CalroliaApiGetObsGeralCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Accepts any combination of the three status arguments; the base decides what Result does
        ''' with them.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ClasseResultado
            Get
                Me.RaiseExceptionIfNecessary
                ' Example: results = {r} with Error Nothing and Cancelled False returns r on every
                ' read.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class CalroliaApiAgOnlineGetByFiltersCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' String-typed like the GetTodasAgendas class; the reply is a single string taken from
        ''' element 0.
        ''' </summary>
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Uses the runtime string conversion rather than a reference cast, so a non-String
                ' element that converts comes back as its text: results = {42} returns "42".
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class CalroliaApiAgOnlineGetAgendasByNSCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Last of the three String-reply classes; its constructor matches all the others.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' Throws before the conversion on a failed or cancelled call, so Nothing from the
                ' line below means a successful call with an empty reply element.
                Me.RaiseExceptionIfNecessary
                ' Example: results = {"abc"} returns "abc"; results = {Nothing} returns Nothing
                ' without error.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
End Namespace
