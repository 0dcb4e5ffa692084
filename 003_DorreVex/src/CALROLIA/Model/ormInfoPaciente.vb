' Holds one patient's plan and account details read from a DataRow, with most values kept as text
' and the balances and patient code as numbers. ConverteDataTableToList builds one instance per
' table row through the DataRow constructor, and the copy constructor duplicates an existing
' instance property by property.
Namespace CALROLIA.Model
    Public Class ormInfoPaciente
        Inherits ormBase
        Implements ImdlDoctors(Of ormInfoPaciente)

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

#Region " Construtores "

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Columns are read by name. Text columns give "" for DBNull through ToString, while
        ''' CodPaciente, SaldoFisioterapia and Saldo must hold numeric values; SaldoFisioterapia
        ''' must also fit in Int16, or Convert throws.
        ''' </summary>
        Public Sub New(ByVal r As DataRow)
            With Me
                .CodPaciente = Convert.ToInt32(r("CodPaciente"))
                .DtConsulta = r("DtConsulta").ToString
                .NomeSegurado = r("NomeSegurado").ToString
                .Matricula = r("Matricula").ToString
                .Validade = r("Validade").ToString
                .Documento = r("Documento").ToString
                .CPF = r("CPF").ToString
                ' The property is spelled EMail but reads the column "Email"; a DataTable finds a
                ' column by name ignoring case when only one column matches.
                .EMail = r("Email").ToString
                .AlteracaoPaciente = r("AlteracaoPaciente").ToString
                .Plano = r("Plano").ToString
                .SaldoFisioterapia = Convert.ToInt16(r("SaldoFisioterapia"))
                .Saldo = Convert.ToInt32(r("Saldo"))
                .SenhaSite = r("SenhaSite").ToString

            End With
        End Sub

        ''' <summary>
        ''' Copies each property from obj. They are all strings or value types, so reassigning a
        ''' property on either instance later does not affect the other.
        ''' </summary>
        Public Sub New(ByVal obj As ormInfoPaciente)
            With Me
                .CodPaciente = obj.CodPaciente
                .DtConsulta = obj.DtConsulta
                .NomeSegurado = obj.NomeSegurado
                .Matricula = obj.Matricula
                .Validade = obj.Validade
                .Documento = obj.Documento
                .CPF = obj.CPF
                .EMail = obj.EMail
                .AlteracaoPaciente = obj.AlteracaoPaciente
                .Plano = obj.Plano
                .SaldoFisioterapia = obj.SaldoFisioterapia
                .Saldo = obj.Saldo
                .SenhaSite = obj.SenhaSite
            End With
        End Sub

#End Region

#Region " Métodos "

        ''' <summary>
        ''' Makes one ormInfoPaciente per row in row order, and an empty table gives an empty list.
        ''' Nothing is read from the instance it is called on.
        ''' </summary>
        Public Function ConverteDataTableToList(ByVal dt As DataTable) As List(Of ormInfoPaciente) Implements ImdlDoctors(Of ormInfoPaciente).ConverteDataTableToList
            Dim List As List(Of ormInfoPaciente)

            List = New List(Of ormInfoPaciente)

            Dim obj As ormInfoPaciente
            For Each r As DataRow In dt.Rows

                obj = New ormInfoPaciente(r)
                List.Add(obj)
            Next

            Return List
        End Function

#End Region

    End Class
End Namespace
