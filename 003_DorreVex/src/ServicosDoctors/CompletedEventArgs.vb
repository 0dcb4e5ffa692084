' Wraps the outcome of asynchronous service calls for event handlers: each class below carries one
' call's results array plus the error, cancellation flag and caller state that it hands to
' AsyncCompletedEventArgs. Apart from their names the classes are identical. The creating code
' passes the raw array into the Friend constructor. A handler then reads Result, which first
' rethrows any stored failure or cancellation and only then casts element 0 to ClasseResultado.
' The Agenda classes here are the e argument types of the matching delegates declared in the
' ServicosDoctors namespace.
Namespace ServicosDoctors

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class ConsumidorAgendaObterHorariosLivresCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Holds the array handed over by the creating code; Result reads only element 0, so any
        ''' further elements are ignored.
        ''' </summary>
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Passes the error, cancel flag and caller state up to AsyncCompletedEventArgs, which
            ' exposes them to the handler as Error, Cancelled and UserState.
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                Me.RaiseExceptionIfNecessary()
                ' Cast of element 0: a ClasseResultado r is returned as r, Nothing is returned as
                ' Nothing, and any other type throws InvalidCastException.
                Return CType(Me.results(0), ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class ConsumidorAgendaObterHorariosAgendaCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        ''' <summary>
        ''' Friend, so instances can only be built inside this assembly;
        ''' ConsumidorAgendaObterHorariosAgendaCompletedEventHandler receives them as its e
        ''' argument.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' This must run before the indexing below. For a failed call it throws
                ' TargetInvocationException wrapping Error, and for a cancelled one
                ' InvalidOperationException, so results is never touched in those cases.
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class ConsumidorAgendaObterAgendamentosParaSMSCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' Keeps the caller's array reference rather than a copy, so later changes to that
            ' array show up in later reads of Result.
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                Me.RaiseExceptionIfNecessary()
                ' A Nothing results array makes this line throw NullReferenceException and an
                ' empty one IndexOutOfRangeException, even when the call reported no error.
                Return CType(Me.results(0), ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class ConsumidorAgendaSMSMarcarEnviadosCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Paired with ConsumidorAgendaSMSMarcarEnviadosCompletedEventHandler; this field is the
        ''' only state the class adds beyond its base.
        ''' </summary>
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' Result is computed on every read with no caching, so each access repeats this
                ' check and the cast below.
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class ConsumidorAgendaReservarHorarioCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        ''' <summary>
        ''' Argument order matches every completed-args class here: results first, then exception,
        ''' cancelled and userState.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' With exception set and cancelled False, Error returns that exception and Result
            ' throws; with neither set, Result returns element 0.
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class ConsumidorAgendaBloquearHorarioCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' A handler for ConsumidorAgendaBloquearHorarioCompletedEventHandler should test
                ' e.Error and e.Cancelled first or guard this read, since a failed call surfaces
                ' here as an exception.
                Me.RaiseExceptionIfNecessary()
                ' Example: results = {r} with no error yields r; results = {r, x} also yields r,
                ' because index 0 is the only one used.
                Return CType(Me.results(0), ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class ConsumidorAgendaExcluirBloqueioHorarioCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Typed as Object(), so what it holds is checked only when Result casts it, not when the
        ''' constructor stores it.
        ''' </summary>
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The caller's state object goes through untouched, and the handler sees that same
            ' object as UserState.
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class ConsumidorAgendaExcluirReservaHorarioCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        ''' <summary>
        ''' Nothing validates results here; a missing or short array is detected only when Result is
        ''' read.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                Me.RaiseExceptionIfNecessary()
                ' CType on Nothing yields Nothing, so when element 0 is Nothing the handler gets a
                ' Nothing Result rather than an error.
                Return CType(Me.results(0), ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class ConsumidorAgendaRemarcarAgendamentoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        ''' <summary>
        ''' When built with cancelled True, the instance reports Cancelled and Result throws
        ''' InvalidOperationException whatever results holds.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' The thrown exceptions come from the base class; this property adds no handling
                ' of its own, so they reach whoever reads Result.
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class ConsumidorAgendaExcluirAgendamentoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Set once in the constructor and never reassigned, since no other member of the class
        ''' writes it.
        ''' </summary>
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                Me.RaiseExceptionIfNecessary()
                ' Delivered through ConsumidorAgendaExcluirAgendamentoCompletedEventHandler; the
                ' handler receives the same ClasseResultado reference that element 0 holds, not a
                ' copy.
                Return CType(Me.results(0), ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class ConsumidorAgendaAlteraStatusAgendamentoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Must stay the constructor's first statement, as Visual Basic requires the base
            ' constructor call before any other code.
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                Me.RaiseExceptionIfNecessary()
                ' Trace: exception Nothing, cancelled False, results {Nothing}; the check passes
                ' and Result returns Nothing without throwing.
                Return CType(Me.results(0), ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class ConsumidorAgendaInserirAgendamentoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        ''' <summary>
        ''' Matches the e type of ConsumidorAgendaInserirAgendamentoCompletedEventHandler; the
        ''' exception given here is what that handler later sees as Error.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' Reading Result in a handler while Error is set raises TargetInvocationException,
                ' and its InnerException is the stored error.
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class ConsumidorAgendaConfirmarAgendamentoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Private, so the array is reachable only through Result and cannot be replaced from
        ''' outside the class.
        ''' </summary>
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                Me.RaiseExceptionIfNecessary()
                ' The return type is fixed to ClasseResultado; if the creating code stores a
                ' different type at index 0, this line throws InvalidCastException.
                Return CType(Me.results(0), ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class ConsumidorAgendaConfirmarAgendamentoExCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        ''' <summary>
        ''' Same as the constructor of the variant without Ex; the two types differ only in which
        ''' handler delegate takes them.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                Me.RaiseExceptionIfNecessary()
                ' The check reads the Error and Cancelled values fixed at construction, so whether
                ' a read throws never changes over the object's life.
                Return CType(Me.results(0), ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class ConsumidorAgendaAtualizaHorariosAgendaOnlineCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        ''' <summary>
        ''' Used as the e argument of
        ''' ConsumidorAgendaAtualizaHorariosAgendaOnlineCompletedEventHandler; that delegate's
        ''' sender is passed alongside and is not kept here.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                Me.RaiseExceptionIfNecessary()
                ' Failure path example: when constructed with exception ex, the line above throws
                ' before this cast, so a Nothing results array causes no NullReferenceException.
                Return CType(Me.results(0), ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class ConsumidorEsperaObterListasEsperaUsuarioCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Same layout as the Agenda classes above; the service result stays in this untyped array
        ''' until Result casts it.
        ''' </summary>
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' Throws when the base class recorded an error or a cancellation, which keeps a
                ' partial or empty results array from being cast.
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class ConsumidorEsperaObterListaEsperaCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        ''' <summary>
        ''' Takes the results array without checking its length, so a zero-length array is accepted
        ''' here and fails only when Result is read.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                Me.RaiseExceptionIfNecessary()
                ' With zero-length results and no stored error, the check passes and this index
                ' throws IndexOutOfRangeException.
                Return CType(Me.results(0), ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class ConsumidorEsperaObterListaEsperaExCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Reachable only through Result, which uses just its first element.
        ''' </summary>
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                Me.RaiseExceptionIfNecessary()
                ' On success with results {r}, where r is a ClasseResultado, the handler gets r
                ' itself; the cast creates no new object.
                Return CType(Me.results(0), ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class ConsumidorVisitasObterListaAtendimentosExCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        ''' <summary>
        ''' The cancelled flag set here is what makes the check below throw
        ''' InvalidOperationException instead of returning a value.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' Only reads of Result go through this call, so a handler that inspects just
                ' Error, Cancelled or UserState never triggers the cast.
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class ConsumidorVisitasObterListaAtendimentosCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        ''' <summary>
        ''' userState can be any object or Nothing; it is passed to the base class unchanged and
        ''' plays no part in Result.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                Me.RaiseExceptionIfNecessary()
                ' A Nothing array, an empty one or a wrongly typed element 0 fails here with
                ' NullReferenceException, IndexOutOfRangeException or InvalidCastException
                ' respectively.
                Return CType(Me.results(0), ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class ConsumidorVisitasObterVisitasPacienteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' The Me qualifier is needed because the parameter has the same name as the field;
            ' without it the parameter would be assigned to itself and the field would stay
            ' Nothing.
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' The check uses only base-class state, so a valid results array cannot override a
                ' recorded error.
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class ConsumidorVisitasObterDetalheVisitaPacienteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        ''' <summary>
        ''' Exception and cancelled may both be set; in that case the check below throws for the
        ''' error first.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                Me.RaiseExceptionIfNecessary()
                ' Returns the object typed as ClasseResultado; callers use its members, and this
                ' class inspects nothing inside it.
                Return CType(Me.results(0), ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class ConsumidorTelefonesObterAgendaTelefonicaGeralCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Typed as an Object array, although Result only ever returns one ClasseResultado from it.
        ''' </summary>
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' After a cancelled call a handler must read Cancelled instead of Result, because
                ' this line throws InvalidOperationException then.
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class ConsumidorTelefonesObterAgendaTelefonicaMedicoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        ''' <summary>
        ''' Friend visibility keeps code outside the assembly from creating instances with arbitrary
        ''' results, error or cancel values.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                Me.RaiseExceptionIfNecessary()
                ' Trace: results {r}, exception Nothing, cancelled False; the check returns
                ' normally and r comes back typed as ClasseResultado.
                Return CType(Me.results(0), ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class ConsumidorTelefonesObterAniversariantesAgendaTelefonicaGeralCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        ''' <summary>
        ''' Nothing is kept beyond the results array and the three base-class values, so the
        ''' instance is fixed once built, apart from the shared array.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                Me.RaiseExceptionIfNecessary()
                ' Repeated reads return the same element 0 as long as the stored array is not
                ' modified elsewhere.
                Return CType(Me.results(0), ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class ConsumidorTelefonesObterAniversariantesAgendaTelefonicaMedicoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        ''' <summary>
        ''' The constructor signature matches every other completed-args class here, so the creating
        ''' code can build each one the same way.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' Last guard before the cast: any error or cancellation stored at construction
                ' ends the read here with an exception.
                Me.RaiseExceptionIfNecessary()
                ' Element 0 is cast and returned directly, with no conversion or default value, so
                ' Nothing stays Nothing.
                Return CType(Me.results(0), ClasseResultado)
            End Get
        End Property
    End Class

End Namespace
