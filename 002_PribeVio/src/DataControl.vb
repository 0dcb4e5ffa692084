Imports System
Imports System.ComponentModel

''' <summary>
''' A DataSet that fills itself from a Btrieve connection when Active is set, and moves a form's
''' binding position over its first table.
''' </summary>
Public Class DataControl
    Inherits DataSet
#Region "Propriedades Privadas"
    Private mvarForm As Windows.Forms.Form
    Private mvarConnectionString As String
    Private mvarSQL As String
    Private mvarActive As Boolean
#End Region

#Region "Propriedades Publicas"
    ''' <summary>
    ''' Setting True opens the connection through Open and fills this DataSet with the SQL text's
    ''' rows, and setting it True again fills again without clearing first. Setting False disposes
    ''' the connection and clears all rows, so the next True builds a new connection from the
    ''' current ConnectionString.
    ''' </summary>
    Property Active() As Boolean
        Get
            Return mvarActive
        End Get
        Set(ByVal Value As Boolean)
            mvarActive = Value
            If Value Then
                Open()
                Dim da As New BtrvDataAdapter(mvarSQL, cn)
                da.Fill(Me)
            Else
                If Not cn Is Nothing Then
                    cn.Dispose()
                    cn = Nothing
                End If
                Me.Clear()
            End If
        End Set
    End Property

    Property ConnectionString() As String
        Get
            Return mvarConnectionString
        End Get
        Set(ByVal Value As String)
            mvarConnectionString = Value
        End Set
    End Property

    Property SQL() As String
        Get
            Return mvarSQL
        End Get
        Set(ByVal Value As String)
            mvarSQL = Value
        End Set
    End Property

    Property Form() As Windows.Forms.Form
        Get
            Return mvarForm
        End Get
        Set(ByVal Value As Windows.Forms.Form)
            mvarForm = Value
        End Set
    End Property

#End Region

#Region "Construtores"
    ''' <summary>
    ''' Adding this object to the container lets the container's disposal reach this object's
    ''' Dispose, which also releases the connection.
    ''' </summary>
    Sub New(ByVal Container As IContainer)
        Me.New()
        Container.Add(Me)
    End Sub

    Public Sub New()
        MyBase.New()

        InitializeComponent()

    End Sub
#End Region

#Region "Componentes Criados pelo Visual Basic"
    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
            If Not cn Is Nothing Then
                cn.Dispose()
                cn = Nothing
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: the following procedure is required by the Component Designer
    'It can be modified using the Component Designer. Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub
#End Region

#Region "Metodos Publicos"

    ''' <summary>
    ''' Created on the first Open from the connection string held at that moment. Later
    ''' ConnectionString changes take effect only after Active is set False and this field is reset.
    ''' </summary>
    Public cn As BtrvConnection
    Sub Open()
        If cn Is Nothing Then cn = New BtrvConnection(Me.mvarConnectionString)
        ' A connection that already exists and is open is reused as it is.
        If cn.State = ConnectionState.Closed Then
            cn.Open()
        End If
    End Sub

    ''' <summary>
    ''' Both navigation methods need Form set and at least one table loaded, and they work on the
    ''' form's CurrencyManager for Tables(0). MovePrev stops at position 0.
    ''' </summary>
    Sub MoveNext()
        If Me.mvarForm.BindingContext.Item(Me.Tables(0)).Position < Me.Tables(0).Rows.Count Then
            Me.mvarForm.BindingContext.Item(Me.Tables(0)).Position += 1
        End If
    End Sub

    Sub MovePrev()
        If Me.mvarForm.BindingContext.Item(Me.Tables(0)).Position > 0 Then
            Me.mvarForm.BindingContext.Item(Me.Tables(0)).Position -= 1
        End If
    End Sub

#End Region

End Class

'Quando o formulario não possuir DataControls, deve FOrçosamente possuir este objeto
Public Class DC
    Inherits DataSet
    Implements System.Windows.Forms.IContainerControl
    ''' <summary>
    ''' Satisfies IContainerControl with no tracked control: the getter returns Nothing and the
    ''' setter discards its value.
    ''' </summary>
    Property ActiveControl() As System.Windows.Forms.Control Implements System.Windows.Forms.IContainerControl.ActiveControl
        Get
            Return Nothing
        End Get
        Set(ByVal Value As System.Windows.Forms.Control)
        End Set
    End Property
    Function ActivateControl(ByVal active As System.Windows.Forms.Control) As Boolean Implements System.Windows.Forms.IContainerControl.ActivateControl

    End Function
End Class
