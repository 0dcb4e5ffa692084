' Holds a patient's insurance and account details read from a DataRow, with a copy constructor and
' a DataTable-to-list conversion. Integer columns are passed to Convert as objects, not as
' strings, so a DBNull value raises an InvalidCastException. Text columns are kept exactly as they
' are, without trimming.
Imports CALROLIA.Model.Util

Namespace CALROLIA.Model
Public Class mdlInfoPaciente
    Inherits mdlBase
    Implements ImdlDoctors(Of mdlInfoPaciente)

#Region "Atributos"
    Public Property CodPaciente As Integer
    Public Property DtConsulta As String
    Public Property NomeSegurado As String
    Public Property Matricula As String
    Public Property Validade As String
    Public Property Documento As String
    Public Property CPF As String
    Public Property EMail As String
    Public Property AlteracaoPaciente As String
    Public Property Plano As String
    Public Property SaldoFisioterapia As Short
    Public Property Saldo As Integer
    Public Property SenhaSite As String

#End Region

#Region "Construtores"

    Public Sub New()

    End Sub

    Public Sub New(r As DataRow)

        ' Convert.ToInt32 on the raw column value accepts a numeric type or a numeric string and
        ' throws on DBNull.
        Me.CodPaciente = Convert.ToInt32(r("CodPaciente"))
        Me.DtConsulta = r("DtConsulta").ToString
        Me.NomeSegurado = r("NomeSegurado").ToString
        Me.Matricula = r("Matricula").ToString
        Me.Validade = r("Validade").ToString
        Me.Documento = r("Documento").ToString
        Me.CPF = r("CPF").ToString
        Me.EMail = r("Email").ToString
        Me.AlteracaoPaciente = r("AlteracaoPaciente").ToString
        Me.Plano = r("Plano").ToString
        ' Convert.ToInt16 throws an OverflowException for values outside -32768 to 32767; for
        ' example, a balance of 40000 fails the whole row.
        Me.SaldoFisioterapia = Convert.ToInt16(r("SaldoFisioterapia"))
        Me.Saldo = Convert.ToInt32(r("Saldo"))
        Me.SenhaSite = r("SenhaSite").ToString
    End Sub

    ''' <summary>
    ''' Copies the thirteen properties declared in this class, one by one. The copy has its own
    ''' property slots, so changing one object afterwards does not change the other.
    ''' </summary>
    Public Sub New(ByVal obj As mdlInfoPaciente)
        CodPaciente = obj.CodPaciente
        DtConsulta = obj.DtConsulta
        NomeSegurado = obj.NomeSegurado
        Matricula = obj.Matricula
        Validade = obj.Validade
        Documento = obj.Documento
        CPF = obj.CPF
        EMail = obj.EMail
        AlteracaoPaciente = obj.AlteracaoPaciente
        Plano = obj.Plano
        SaldoFisioterapia = obj.SaldoFisioterapia
        Saldo = obj.Saldo
        SenhaSite = obj.SenhaSite
    End Sub

#End Region

    Public Function ConverteDataTableToList(ByVal dt As System.Data.DataTable) As System.Collections.Generic.List(Of mdlInfoPaciente) Implements ImdlDoctors(Of mdlInfoPaciente).ConverteDataTableToList
        Dim lstInfo As New List(Of mdlInfoPaciente)
        ' Makes one object per row in table order. An empty table gives an empty list.
        For Each row As DataRow In dt.Rows
            Dim obj = New mdlInfoPaciente(row)
            lstInfo.Add(obj)
        Next
        Return lstInfo
    End Function

End Class
End Namespace
