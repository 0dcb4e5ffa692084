' Example of the library calls no program of the suite makes, on a sample clinic made by
' stubs/SampleClinic: PribeVio's DataLayer with its own entities, a DataControl filled from a
' SELECT, and DoctorsOfficeUtil's ClasseDataAccess bound to a small form and read asynchronously.
' Usage: DataExample.exe <pasta do sistema>
Imports System.Windows.Forms
Imports PribeVio
Imports DoctorsOffice.Util

Public Module Programa

    Public Pasta As String

    Public Function Main(ByVal Args() As String) As Integer
        If Args.Length = 0 Then
            Console.WriteLine("DataExample <pasta do sistema>")
            Return 1
        End If
        Pasta = Args(0)

        ' DataLayer over a connection of GenericDataAccess, given the clinic's tables
        Dim Cn As BtrvConnection = GenericDataAccess.GetConnection("")
        Cn.AddDataBase(TabelasDoctors.DataBaseDoctorsOffice(Pasta))
        Cn.Open()
        DataLayer.Connection = Cn

        Dim Novo As New Paciente With {.CodPaciente = 900, .Nome = "ZELIA EXEMPLO", .CodConvenio = 2}
        Novo.Save("PACIENTE")
        Console.WriteLine("1. Save (DataLayer.Insert): paciente {0} gravado", Novo.CodPaciente)

        Dim Lido As Paciente = DataLayer.ExecuteQuery("CodPaciente = 900", "PACIENTE", GetType(Paciente))(0)
        Console.WriteLine("2. DataLayer.ExecuteQuery: {0} {1}, convênio {2}", Lido.CodPaciente, Lido.Nome, Lido.CodConvenio)

        Lido.Nome = "ZELIA EXEMPLO ALTERADA"
        DataLayer.Update(Lido, "PACIENTE")
        Lido = DataLayer.ExecuteQuery("CodPaciente = 900", "PACIENTE", GetType(Paciente))(0)
        Console.WriteLine("3. DataLayer.Update: relido {0} {1}", Lido.CodPaciente, Lido.Nome)

        Dim Achou As Boolean = Lido.GetChieldObject("Convenio")
        Console.WriteLine("4. GetChieldObject(""Convenio""): {0} -> {1} {2}", Achou, Lido.Convenio.CodConvenio, Lido.Convenio.NomeConvenio)

        Application.Run(New FormExemplo(Cn))
        Cn.Close()
        Return 0
    End Function
End Module
