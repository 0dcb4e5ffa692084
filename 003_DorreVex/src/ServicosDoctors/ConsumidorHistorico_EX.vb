' Carries the outcome of asynchronous web service calls to completion handlers, with one event
' args class per operation. Each class takes the raw results array, any error, the cancel flag and
' the caller's user state. Its Friend constructor passes error, flag and state to
' AsyncCompletedEventArgs and keeps the array. Its Result property first lets the base class throw
' if the call failed or was cancelled, then casts element 0 to ClasseResultado. Handlers should
' test Error and Cancelled before reading Result, because Result throws in either case. Option
' Strict On is why every cast from Object is written as an explicit CType.
Option Explicit On
Option Strict On

Namespace ServicosDoctors

    ''' <summary>
    ''' The attributes mark the class as produced by the System.Web.Services tooling, make the
    ''' debugger step over its members, and stop the designer from opening it as a visual component;
    ''' none of them changes what the class does at run time.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.4084.0"), _
     System.Diagnostics.DebuggerStepThrough(), _
     System.ComponentModel.DesignerCategory("code")> _
    Public Class ConsumidorHistoricoAnexarImagemCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Raw return values of the call in the order received. Only index 0 is read, so any
        ''' further elements are ignored.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' Friend limits construction to code in the same assembly, so handlers in other assemblies
        ''' receive instances but never build them.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base class stores exception, cancelled and userState and exposes them as Error,
            ' Cancelled and UserState. VB requires this call to be the first statement of the
            ' constructor.
            MyBase.New(exception, cancelled, userState)
            ' Arrays are reference types, so this keeps the array passed in rather than a copy; a
            ' later change to that array is seen by Result.
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' If Error is set, this throws a TargetInvocationException that wraps it.
                ' Otherwise, if Cancelled is True, it throws an InvalidOperationException. Error
                ' is checked first, so a call that both failed and was cancelled reports the
                ' error.
                Me.RaiseExceptionIfNecessary()
                ' With results = {r}, exception Nothing and cancelled False, this returns r. A
                ' Nothing element yields Nothing, and an element of another type raises
                ' InvalidCastException.
                Return CType(Me.results(0), ClasseResultado)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Apart from its name, the body matches the class above, so a handler for this event sees the
    ''' same Error, Cancelled, UserState and Result behaviour.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.4084.0"), _
     System.Diagnostics.DebuggerStepThrough(), _
     System.ComponentModel.DesignerCategory("code")> _
    Public Class ConsumidorHistoricoObterListaHistoricosCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' Nothing is cached: every read of Result repeats the error and cancel checks and
                ' casts the element again, so each read can throw on its own.
                Me.RaiseExceptionIfNecessary()
                ' A Nothing results array raises NullReferenceException here, and an empty one
                ' raises IndexOutOfRangeException. Both can happen only after the error and cancel
                ' checks have passed.
                Return CType(Me.results(0), ClasseResultado)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Each event args type in this file is independent; none inherits from another, and each
    ''' derives directly from AsyncCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.4084.0"), _
     System.Diagnostics.DebuggerStepThrough(), _
     System.ComponentModel.DesignerCategory("code")> _
    Public Class ConsumidorHistoricoObterListaHistoricosExCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Written only by the constructor and private, so the array reference stays fixed for the
        ''' life of the instance.
        ''' </summary>
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' Trace with exception Nothing and cancelled True: this throws
                ' InvalidOperationException before results is touched, so a Nothing array causes
                ' no NullReferenceException in that case.
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), ClasseResultado)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The cast target is ClasseResultado here as in every other class in the file, so one result
    ''' handler can serve several of these events.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.4084.0"), _
     System.Diagnostics.DebuggerStepThrough(), _
     System.ComponentModel.DesignerCategory("code")> _
    Public Class ConsumidorHistoricoObterHistoricoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        ''' <summary>
        ''' userState is passed to the base unchanged and comes back through UserState, which lets a
        ''' caller that started several calls tell their completions apart.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As ClasseResultado
            Get
                Me.RaiseExceptionIfNecessary()
                ' With results holding three elements, only the first is returned; the other two
                ' stay unreachable through this class.
                Return CType(Me.results(0), ClasseResultado)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Instances expose no setters, so a handler can read the outcome but cannot change it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.4084.0"), _
     System.Diagnostics.DebuggerStepThrough(), _
     System.ComponentModel.DesignerCategory("code")> _
    Public Class ConsumidorHistoricoObterHistoricoFormatadoExCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' ReadOnly with no parameters: the value comes only from the stored array and the base
        ''' flags, never from arguments.
        ''' </summary>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' Error can be read directly without throwing; only Result turns a stored error
                ' into a thrown exception.
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), ClasseResultado)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The DebuggerStepThrough attribute means that stepping into Result in the debugger passes
    ''' over its body, so exceptions from the checks appear to come from the reading line.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.4084.0"), _
     System.Diagnostics.DebuggerStepThrough(), _
     System.ComponentModel.DesignerCategory("code")> _
    Public Class ConsumidorHistoricoObterHistoricoFormatadoComPosicoesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        ''' <summary>
        ''' The exception argument may be Nothing for a successful call; the base class then reports
        ''' Error as Nothing and the check in Result does not throw on it.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As ClasseResultado
            Get
                Me.RaiseExceptionIfNecessary()
                ' The cast needs results(0) to be a ClasseResultado or Nothing. Any other runtime
                ' type fails here with InvalidCastException, even though the call itself
                ' succeeded.
                Return CType(Me.results(0), ClasseResultado)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Differs from the class above only by name, so the same rules on error, cancel and element 0
    ''' apply.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.4084.0"), _
     System.Diagnostics.DebuggerStepThrough(), _
     System.ComponentModel.DesignerCategory("code")> _
    Public Class ConsumidorHistoricoObterHistoricoFormatadoComPosicoesEXCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        ''' <summary>
        ''' Parameters mirror the base constructor with the results array added in front; the
        ''' remaining three pass through in the same order.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' An exception thrown here propagates into the completion handler that read
                ' Result, unless that handler catches it.
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), ClasseResultado)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The results field, constructor and Result property form the whole contract: the array in,
    ''' and at most one typed value out.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.4084.0"), _
     System.Diagnostics.DebuggerStepThrough(), _
     System.ComponentModel.DesignerCategory("code")> _
    Public Class ConsumidorHistoricoObterLinhaHistoricoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        ''' <summary>
        ''' Passing cancelled True marks the outcome as cancelled regardless of what the array
        ''' holds, since Result then throws before reading it.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As ClasseResultado
            Get
                Me.RaiseExceptionIfNecessary()
                ' Worked case: results = {Nothing}, no error, not cancelled. Result returns
                ' Nothing without throwing, so handlers must check for Nothing as well.
                Return CType(Me.results(0), ClasseResultado)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' As with its neighbours, the outcome of the operation named by the class arrives only through
    ''' element 0 of the results array.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.4084.0"), _
     System.Diagnostics.DebuggerStepThrough(), _
     System.ComponentModel.DesignerCategory("code")> _
    Public Class ConsumidorHistoricoAtualizarLinhaHistoricoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        ''' <summary>
        ''' No validation is done here: a Nothing or empty array is accepted and any problem shows
        ''' up only when Result is read.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As ClasseResultado
            Get
                Me.RaiseExceptionIfNecessary()
                ' CType on an element already typed as ClasseResultado returns the same reference,
                ' so every successful read of Result returns the same object.
                Return CType(Me.results(0), ClasseResultado)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Same layout as the classes above; only the class name ties it to its operation.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.4084.0"), _
     System.Diagnostics.DebuggerStepThrough(), _
     System.ComponentModel.DesignerCategory("code")> _
    Public Class ConsumidorPreConsultaInsertPreConsultaCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        ''' <summary>
        ''' Construction is cheap, storing three values in the base and one reference here, with no
        ''' work done until Result is read.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As ClasseResultado
            Get
                Me.RaiseExceptionIfNecessary()
                ' Reached only when Error is Nothing and Cancelled is False; both flags are fixed
                ' at construction, so the outcome of the checks never changes between reads.
                Return CType(Me.results(0), ClasseResultado)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Like every class here, it adds no state beyond the results array to what
    ''' AsyncCompletedEventArgs already holds.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.4084.0"), _
     System.Diagnostics.DebuggerStepThrough(), _
     System.ComponentModel.DesignerCategory("code")> _
    Public Class ConsumidorHistoricoInsertHistoricoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' RaiseExceptionIfNecessary is a protected base member, reachable here because the
                ' class derives from AsyncCompletedEventArgs.
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), ClasseResultado)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Holds its operation's outcome under the same rules as the others: error first, then cancel,
    ''' then element 0.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.4084.0"), _
     System.Diagnostics.DebuggerStepThrough(), _
     System.ComponentModel.DesignerCategory("code")> _
    Public Class ConsumidorHistoricoObterFormatoExCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        ''' <summary>
        ''' The array is kept as Object() because the values arrive untyped; the typed view exists
        ''' only in Result.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As ClasseResultado
            Get
                Me.RaiseExceptionIfNecessary()
                ' Under Option Strict On an implicit narrowing from Object would not compile,
                ' hence the explicit CType.
                Return CType(Me.results(0), ClasseResultado)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The pair formed by this class and the one above differ only in name; their Result behaviour
    ''' is identical.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.4084.0"), _
     System.Diagnostics.DebuggerStepThrough(), _
     System.ComponentModel.DesignerCategory("code")> _
    Public Class ConsumidorHistoricoObterFormatoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        ''' <summary>
        ''' Each instance records exactly one completion: exception, cancel flag and state are set
        ''' once here and never replaced.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As ClasseResultado
            Get
                Me.RaiseExceptionIfNecessary()
                ' If the array has one element of the right type, this returns it. Element 0 is
                ' the only position inspected.
                Return CType(Me.results(0), ClasseResultado)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Handlers for this event get the same error, cancel and result rules as the other classes in
    ''' the file.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.4084.0"), _
     System.Diagnostics.DebuggerStepThrough(), _
     System.ComponentModel.DesignerCategory("code")> _
    Public Class ConsumidorPreConsultaObterFormatoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        ''' <summary>
        ''' Friend plus a private field means that, outside this assembly, the stored array can be
        ''' observed only through Result.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As ClasseResultado
            Get
                Me.RaiseExceptionIfNecessary()
                ' An empty array, length 0, makes index 0 out of range, raising
                ' IndexOutOfRangeException instead of returning Nothing.
                Return CType(Me.results(0), ClasseResultado)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Matches the other classes field for field; changing the cast type here would affect only
    ''' this event's handlers.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.4084.0"), _
     System.Diagnostics.DebuggerStepThrough(), _
     System.ComponentModel.DesignerCategory("code")> _
    Public Class ConsumidorHistoricoObterHistoricoFormatadoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' When both exception and cancelled are given, this throws
                ' TargetInvocationException, because the error check runs before the cancel check.
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), ClasseResultado)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Another single-result wrapper; nothing in it depends on the other classes in the file.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.4084.0"), _
     System.Diagnostics.DebuggerStepThrough(), _
     System.ComponentModel.DesignerCategory("code")> _
    Public Class ConsumidorHistoricoObterHistoricosPacienteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        ''' <summary>
        ''' cancelled False with a non-Nothing exception still makes Result throw, because the error
        ''' check does not depend on the cancel flag.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As ClasseResultado
            Get
                Me.RaiseExceptionIfNecessary()
                ' The InnerException of a thrown TargetInvocationException is the exception passed
                ' to the constructor, which is where handlers find the real failure.
                Return CType(Me.results(0), ClasseResultado)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The body repeats the pattern exactly, so any change to the pattern has to be made in each
    ''' class separately.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.4084.0"), _
     System.Diagnostics.DebuggerStepThrough(), _
     System.ComponentModel.DesignerCategory("code")> _
    Public Class ConsumidorHistoricoObterImagensHistoricoPacienteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        ''' <summary>
        ''' The cancel flag passes straight to the base, where Cancelled reports it and Result turns
        ''' it into an exception.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As ClasseResultado
            Get
                Me.RaiseExceptionIfNecessary()
                ' Returns Nothing when element 0 is Nothing, so a successful call does not
                ' guarantee a usable object.
                Return CType(Me.results(0), ClasseResultado)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Like the rest, this class does no I/O and holds only the outcome already received.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.4084.0"), _
     System.Diagnostics.DebuggerStepThrough(), _
     System.ComponentModel.DesignerCategory("code")> _
    Public Class ConsumidorHistoricoObterAnexoHistoricoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        ''' <summary>
        ''' The results array may be shared with whoever built it, since only its reference is
        ''' stored.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As ClasseResultado
            Get
                Me.RaiseExceptionIfNecessary()
                ' Worked case: results = {r, x}. Result returns r, and x is never read or cast.
                Return CType(Me.results(0), ClasseResultado)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Same contract as its neighbours; the class name alone ties it to its operation.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.4084.0"), _
     System.Diagnostics.DebuggerStepThrough(), _
     System.ComponentModel.DesignerCategory("code")> _
    Public Class ConsumidorHistoricoObterTextoAnexoExCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        ''' <summary>
        ''' userState may be Nothing; the base stores it as given and nothing here depends on it.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As ClasseResultado
            Get
                Me.RaiseExceptionIfNecessary()
                ' Reading Result twice on a failed call throws twice, because no outcome is
                ' remembered between reads.
                Return CType(Me.results(0), ClasseResultado)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Separate from the class above only by name, with an identical body.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.4084.0"), _
     System.Diagnostics.DebuggerStepThrough(), _
     System.ComponentModel.DesignerCategory("code")> _
    Public Class ConsumidorHistoricoObterTextoAnexoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        ''' <summary>
        ''' All four values are fixed from this point on, so reading the instance from several
        ''' threads sees the same data.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As ClasseResultado
            Get
                Me.RaiseExceptionIfNecessary()
                ' Error checks come first, so a cancelled call never reaches this cast even if the
                ' array is well formed.
                Return CType(Me.results(0), ClasseResultado)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Carries its operation's single typed result through the shared pattern.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.4084.0"), _
     System.Diagnostics.DebuggerStepThrough(), _
     System.ComponentModel.DesignerCategory("code")> _
    Public Class ConsumidorHistoricoObterFormatosCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        ''' <summary>
        ''' No member here reads userState back; it is available only through the base UserState
        ''' property.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As ClasseResultado
            Get
                Me.RaiseExceptionIfNecessary()
                ' The cast fails with InvalidCastException only for a non-Nothing element whose
                ' type is not ClasseResultado.
                Return CType(Me.results(0), ClasseResultado)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Matches the others, though its field uses the Object() spelling; the two array spellings
    ''' declare the same type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.4084.0"), _
     System.Diagnostics.DebuggerStepThrough(), _
     System.ComponentModel.DesignerCategory("code")> _
    Public Class ConsumidorHistoricoAdicionarLembreteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Declared as Object() instead of results() As Object; both forms give a one-dimensional
        ''' Object array, so behaviour is unchanged.
        ''' </summary>
        Private results As Object()

        Friend Sub New(ByVal results As Object(), ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As ClasseResultado
            Get
                Me.RaiseExceptionIfNecessary()
                ' Returns element 0 only after the base checks pass, as in the classes above.
                Return CType(Me.results(0), ClasseResultado)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Same pattern again; only the name and the Object() spelling set it apart from the earlier
    ''' classes.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.4084.0"), _
     System.Diagnostics.DebuggerStepThrough(), _
     System.ComponentModel.DesignerCategory("code")> _
    Public Class CalroliaApiImagesGetByPathCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results As Object()

        ''' <summary>
        ''' Friend construction here also keeps handler code from creating fake outcomes from
        ''' outside the assembly.
        ''' </summary>
        Friend Sub New(ByVal results As Object(), ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As ClasseResultado
            Get
                Me.RaiseExceptionIfNecessary()
                ' Worked case: exception ex and cancelled False give TargetInvocationException
                ' with InnerException ex, and results is never read.
                Return CType(Me.results(0), ClasseResultado)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Shares the contract of every other class in this file: error first, cancel second, then
    ''' element 0.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.4084.0"), _
     System.Diagnostics.DebuggerStepThrough(), _
     System.ComponentModel.DesignerCategory("code")> _
    Public Class ConsumidorImagensObterImagemDetalhePessoaCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results As Object()

        ''' <summary>
        ''' Stores the array reference unchanged; a Nothing array is accepted here and fails only
        ''' when Result is read.
        ''' </summary>
        Friend Sub New(ByVal results As Object(), ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As ClasseResultado
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), ClasseResultado)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Same body as the others, for the operation this class is named after.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.4084.0"), _
     System.Diagnostics.DebuggerStepThrough(), _
     System.ComponentModel.DesignerCategory("code")> _
    Public Class ConsumidorAnexosObterAnexoByIDCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As ClasseResultado
            Get
                Me.RaiseExceptionIfNecessary()
                ' Any success path ends here: one index read and one cast, with no other
                ' processing of the returned value.
                Return CType(Me.results(0), ClasseResultado)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Matches the class above in every member.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.4084.0"), _
     System.Diagnostics.DebuggerStepThrough(), _
     System.ComponentModel.DesignerCategory("code")> _
    Public Class ConsumidorAnexosObterArquivoAnexoByIDCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        ''' <summary>
        ''' The base constructor runs before the array is stored; neither step reads the other's
        ''' values.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As ClasseResultado
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), ClasseResultado)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Built and read like its neighbours, with element 0 as the sole typed result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.4084.0"), _
     System.Diagnostics.DebuggerStepThrough(), _
     System.ComponentModel.DesignerCategory("code")> _
    Public Class ConsumidorAnexosObterCodigoAcessoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As ClasseResultado
            Get
                Me.RaiseExceptionIfNecessary()
                ' A handler that checked Cancelled and Error first can read Result here without
                ' either base exception.
                Return CType(Me.results(0), ClasseResultado)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Follows the same single-result pattern.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.4084.0"), _
     System.Diagnostics.DebuggerStepThrough(), _
     System.ComponentModel.DesignerCategory("code")> _
    Public Class ConsumidorImpresosGeraisObterModeloAtestadoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As ClasseResultado
            Get
                Me.RaiseExceptionIfNecessary()
                ' Element 0 is cast without inspection, so a value of the wrong type surfaces only
                ' as InvalidCastException here.
                Return CType(Me.results(0), ClasseResultado)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Identical in body to the class above.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.4084.0"), _
     System.Diagnostics.DebuggerStepThrough(), _
     System.ComponentModel.DesignerCategory("code")> _
    Public Class ConsumidorImpresosGeraisObterAtestadoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        ''' <summary>
        ''' Exception, cancel flag and state go to the base in the same order as the parameters.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As ClasseResultado
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), ClasseResultado)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Same contract as the rest of the file.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.4084.0"), _
     System.Diagnostics.DebuggerStepThrough(), _
     System.ComponentModel.DesignerCategory("code")> _
    Public Class ConsumidorImpGeraisObterCabecalhoOuRodapeAtestadoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As ClasseResultado
            Get
                Me.RaiseExceptionIfNecessary()
                ' Each read casts results(0) again; the result is the same reference each time as
                ' long as the array is unchanged.
                Return CType(Me.results(0), ClasseResultado)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Mirrors the class above apart from its name.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.4084.0"), _
     System.Diagnostics.DebuggerStepThrough(), _
     System.ComponentModel.DesignerCategory("code")> _
    Public Class ConsumidorImpGeraisObterCabecalhoOuRodapeImpressosCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        ''' <summary>
        ''' Accepts any array length; length 0 is only detected later, by the index in Result.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As ClasseResultado
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), ClasseResultado)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Another wrapper with the shared error, cancel and element-0 rules.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.4084.0"), _
     System.Diagnostics.DebuggerStepThrough(), _
     System.ComponentModel.DesignerCategory("code")> _
    Public Class ConsumidorImpresosGeraisObterGpExamesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As ClasseResultado
            Get
                Me.RaiseExceptionIfNecessary()
                ' Worked case: cancelled True and exception Nothing give InvalidOperationException
                ' before this line runs.
                Return CType(Me.results(0), ClasseResultado)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Same layout as its neighbours.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.4084.0"), _
     System.Diagnostics.DebuggerStepThrough(), _
     System.ComponentModel.DesignerCategory("code")> _
    Public Class ConsumidorImpresosGeraisObterExamesFromGpCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As ClasseResultado
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), ClasseResultado)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Same layout and behaviour as the classes above.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.4084.0"), _
     System.Diagnostics.DebuggerStepThrough(), _
     System.ComponentModel.DesignerCategory("code")> _
    Public Class ConsumidorImpresosGeraisObterExamesRotinasCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As ClasseResultado
            Get
                Me.RaiseExceptionIfNecessary()
                ' Returns Nothing when the call produced a Nothing element, so callers must test
                ' for Nothing as well as for exceptions.
                Return CType(Me.results(0), ClasseResultado)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Carries one typed result under the same rules.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.4084.0"), _
     System.Diagnostics.DebuggerStepThrough(), _
     System.ComponentModel.DesignerCategory("code")> _
    Public Class ConsumidorReceitaObterConfiguracaoImpressosCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As ClasseResultado
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), ClasseResultado)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Identical pattern, with its own class name.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.4084.0"), _
     System.Diagnostics.DebuggerStepThrough(), _
     System.ComponentModel.DesignerCategory("code")> _
    Public Class ConsumidorImpressosColocarWPPFilaPendentesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As ClasseResultado
            Get
                Me.RaiseExceptionIfNecessary()
                ' Every element after index 0 is ignored, whatever the array length.
                Return CType(Me.results(0), ClasseResultado)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Same pattern as above; the class that follows has an identical body.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.4084.0"), _
     System.Diagnostics.DebuggerStepThrough(), _
     System.ComponentModel.DesignerCategory("code")> _
    Public Class CalroliaApiLaudoGetByPacienteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As ClasseResultado
            Get
                Me.RaiseExceptionIfNecessary()
                ' The error and cancel checks precede this cast here as in every other class.
                Return CType(Me.results(0), ClasseResultado)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Same pattern as CalroliaApiLaudoGetByPacienteCompletedEventArgs, with an identical body.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.4084.0"), _
     System.Diagnostics.DebuggerStepThrough(), _
     System.ComponentModel.DesignerCategory("code")> _
    Public Class CalroliaApiLaudoGetByCodExamPaciCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Private to this class and assigned only by its constructor, like the field in every
        ''' other class.
        ''' </summary>
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As ClasseResultado
            Get
                Me.RaiseExceptionIfNecessary()
                ' Worked case: results = {r} with no error or cancel gives r, the same as the
                ' class above.
                Return CType(Me.results(0), ClasseResultado)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Follows the shared pattern without change.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.4084.0"), _
     System.Diagnostics.DebuggerStepThrough(), _
     System.ComponentModel.DesignerCategory("code")> _
    Public Class ConsumidorLaudoObterLaudosExbicaoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As ClasseResultado
            Get
                Me.RaiseExceptionIfNecessary()
                ' Same cast and index as elsewhere; an empty array raises
                ' IndexOutOfRangeException.
                Return CType(Me.results(0), ClasseResultado)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The last class in the file, with a body identical to its neighbours.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.4084.0"), _
     System.Diagnostics.DebuggerStepThrough(), _
     System.ComponentModel.DesignerCategory("code")> _
    Public Class ConsumidorLaudoObterLaudoExbicaoByIdCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        ''' <summary>
        ''' Stores the reference, so later changes to the array by its creator are visible through
        ''' Result.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As ClasseResultado
            Get
                Me.RaiseExceptionIfNecessary()
                ' Reached only after both base checks pass; returns element 0 cast to
                ' ClasseResultado, or Nothing if that element is Nothing.
                Return CType(Me.results(0), ClasseResultado)
            End Get
        End Property
    End Class

End Namespace
