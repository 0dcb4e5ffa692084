Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace ServicosDoctors

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0"),  _
     Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class MyFuncCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As ClasseResultado
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0"),  _
     Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ConsumidorBoletosObterBoletosClienteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As ClasseResultado
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class

End Namespace
