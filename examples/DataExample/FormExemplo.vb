' The small form: a DataControl moved along its rows, and two fields of a ClasseDataAccess bound to
' text boxes, then an asynchronous read of the patients, one row per timer tick.
Imports System.Windows.Forms
Imports PribeVio
Imports DoctorsOffice.Util
Imports DoctorsOffice.Util.Orms

Public Class FormExemplo
    Inherits Form

    Private ReadOnly Cn As BtrvConnection
    Private ReadOnly txtNome As New TextBox With {.Top = 10, .Left = 10, .Width = 260}
    Private ReadOnly txtFone As New TextBox With {.Top = 40, .Left = 10, .Width = 260}
    Private WithEvents da As ClasseDataAccess
    Private ReadOnly Lidos As New Collection

    Public Sub New(ByVal Conexao As BtrvConnection)
        Cn = Conexao
        Text = "DataExample"
        Controls.Add(txtNome)
        Controls.Add(txtFone)
    End Sub

    Private Sub FormExemplo_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ' DataControl: a DataSet filled from its SQL, moved through the form's BindingContext
        Dim dc As New DataControl With {.SQL = "SELECT CodPaciente, Nome FROM PACIENTE", .Form = Me}
        dc.cn = Cn
        dc.Active = True
        Console.WriteLine("5. DataControl.Active: {0} linhas, atual {1}", dc.Tables(0).Rows.Count, Atual(dc))
        dc.MoveNext()
        Console.WriteLine("   MoveNext: {0}", Atual(dc))
        dc.MovePrev()
        Console.WriteLine("   MovePrev: {0}", Atual(dc))

        ' ClasseDataAccess: two fields bound to the text boxes
        ClasseDataAccess.DataBasePath = Pasta & "\DADOS"
        da = New ClasseDataAccess(TabelasDoctors.enumTabelasDoctors.Pacientes, ClasseDataAccess.enumDataBaseType.eDataBaseTypePublicFolder)
        da.BindField("Nome", txtNome)
        da.BindField("Fone", txtFone)
        ' GetById reads patient 1 into Pac (refreshing the boxes too); a caller refreshes them from an object it holds
        Dim Pac As New ClasseORMPacientes
        da.GetById(Pac, 1)
        da.BindingRefreshControls(Pac)
        Console.WriteLine("6. BindingRefreshControls: Nome '{0}', Fone '{1}'", txtNome.Text, txtFone.Text)

        ' A filter naming a field the table has not: refused before any row is read
        Dim Ok As Boolean = da.AsyncGetByFilter(New Collection, KeyFilter:="PLANO = 1")
        Console.WriteLine("7. AsyncGetByFilter(KeyFilter ""PLANO = 1""): {0}, erro {1}: {2}", Ok, da.LastError, da.LastErrorDescription)
        Console.WriteLine("8. AsyncGetByFilter(Filter ""CODCONVENIO = 1""), o resto uma linha por tick do timer:")
        Ok = da.AsyncGetByFilter(Lidos, Filter:="CODCONVENIO = 1")
        Console.WriteLine("   AsyncGetByFilter: {0}", Ok)
        If Not Ok Then Close()
    End Sub

    Private Function Atual(ByVal dc As DataControl) As String
        Dim Posicao As Integer = BindingContext(dc.Tables(0)).Position
        Return Posicao & " = " & dc.Tables(0).Rows(Posicao)("NOME")
    End Function

    Private Sub da_BeforeRefreshControl(ByVal fieldName As String, ByVal Obj As Object, ByRef Value As Object, ByRef Cancel As Boolean) Handles da.BeforeRefreshControl
        If fieldName = "Fone" Then Value = Format(Val(Value), "(00) 00000-0000")
    End Sub

    Private Sub da_CreateNewObject(ByRef Obj As Object) Handles da.CreateNewObject
        Obj = New ClasseORMPacientes
    End Sub

    Private Sub da_Progress(ByVal NRowsReaded As Long, ByVal NRowsAffected As Long, ByRef Cancel As Boolean) Handles da.Progress
        Console.WriteLine("   Progress: {0} lidas, {1} aceitas", NRowsReaded, NRowsAffected)
    End Sub

    Private Sub da_Finish(ByVal Operation As ClasseDataAccess.enumDataAccessOperation, ByVal Async As Boolean, ByVal result As Object, ByVal NRowsAffected As Long, ByVal LastError As Integer, ByVal Canceled As Boolean) Handles da.Finish
        If Not Async Then Return
        Console.WriteLine("   Finish: {0} pacientes ({1}), status {2}", NRowsAffected, String.Join(", ", Lidos.Cast(Of ClasseORMPacientes).Select(Function(p) p.Nome)), LastError)
        Close()
    End Sub
End Class
