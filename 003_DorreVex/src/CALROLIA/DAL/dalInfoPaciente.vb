Imports DoctorsOffice.Util
Imports DorreVex.CALROLIA.Model
Imports PribeVio

Namespace CALROLIA.DAL
    ''' <summary>
    ''' Data access for the patient guide table stored in GUIA.DAT. It follows the same dalBase
    ''' pattern as the agenda class, but with one fixed table named by NomeTabelaDoctors.
    ''' </summary>
    Public Class dalInfoPaciente
        Inherits dalBase
        Implements IdalDoctors(Of mdlInfoPaciente)

        Public Sub New(ByVal command As BtrvCommand)
            MyBase.New(command)
            NomeArquivoBtrieve = "GUIA.DAT"
            NomeTabelaDoctors = "GUIA"
        End Sub
        ''' <summary>
        ''' Cleans the model's strings, then runs the INSERT built by the base class. Returns the
        ''' affected-row count, or 0 for a Nothing model or a command without a connection.
        ''' </summary>
        Public Function dbInsert(modelo As mdlInfoPaciente) As Integer Implements IdalDoctors(Of mdlInfoPaciente).dbInsert
            If modelo Is Nothing Then Return 0
            If (cmd Is Nothing) Or (cmd.Connection Is Nothing) Then Return 0
            Try
                RemoveApostrofoObjInfoPaciente(modelo)
                cmd.CommandText = getSQLInsert(modelo, NomeTabelaDoctors)
                Return cmd.ExecuteNonQuery()
            Catch ex As Exception
                Debug.Print(ex.Message)
                Throw New Exception(ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' The UPDATE is keyed on CODPACIENTE using the model's CodPaciente. Changing CodPaciente
        ''' in the model therefore targets a different row rather than renaming this one.
        ''' </summary>
        Public Function dbUpdate(modelo As mdlInfoPaciente) As Integer Implements IdalDoctors(Of mdlInfoPaciente).dbUpdate
            If modelo Is Nothing Then Return 0
            If (cmd Is Nothing) Or (cmd.Connection Is Nothing) Then Return 0
            Try
                RemoveApostrofoObjInfoPaciente(modelo)
                cmd.CommandText = getSQLUpdate(modelo, NomeTabelaDoctors, "CODPACIENTE", CStr(modelo.CodPaciente))
                Return cmd.ExecuteNonQuery()
            Catch ex As Exception
                Debug.Print(ex.Message)
                Throw New Exception(ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' Deletes by CODPACIENTE. No string cleaning runs here, since only CodPaciente, converted
        ''' with CStr, enters the SQL.
        ''' </summary>
        Public Function dbDelete(modelo As mdlInfoPaciente) As Integer Implements IdalDoctors(Of mdlInfoPaciente).dbDelete
            If modelo Is Nothing Then Return 0
            If (cmd Is Nothing) Or (cmd.Connection Is Nothing) Then Return 0
            Try
                cmd.CommandText = getSQLDelete(NomeTabelaDoctors, "CODPACIENTE", CStr(modelo.CodPaciente))
                Return cmd.ExecuteNonQuery()
            Catch ex As Exception
                Debug.Print(ex.Message)
                Throw New Exception(ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' Runs the given SQL as is and returns the base helper's DataTable.
        ''' </summary>
        Public Function dbSelectToDataTable(strSQL As String) As DataTable Implements IdalDoctors(Of mdlInfoPaciente).dbSelectToDataTable
            If (cmd Is Nothing) Or (cmd.Connection Is Nothing) Then Return Nothing
            Try
                Return dbExecutaSQLRetornaDataTable(strSQL, cmd)
            Catch ex As Exception
                Debug.Print(ex.Message)
                Throw New Exception(ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' Row-to-model conversion is done by ConverteDataTableToList on a fresh mdlInfoPaciente.
        ''' </summary>
        Public Function dbSelectToList(strSQL As String) As System.Collections.Generic.List(Of mdlInfoPaciente) Implements IdalDoctors(Of mdlInfoPaciente).dbSelectToList
            If (cmd Is Nothing) Or (cmd.Connection Is Nothing) Then Return Nothing
            Try
                Dim l As New List(Of mdlInfoPaciente)
                Dim dt = dbExecutaSQLRetornaDataTable(strSQL, cmd)
                Dim m = New mdlInfoPaciente
                Return m.ConverteDataTableToList(dt)
            Catch ex As Exception
                Debug.Print(ex.Message)
                Throw New Exception(ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' Builds a model from the first row only. Any further rows are ignored, and an empty
        ''' result gives Nothing.
        ''' </summary>
        Public Function dbSelectToModel(strSQL As String) As mdlInfoPaciente Implements IdalDoctors(Of mdlInfoPaciente).dbSelectToModel
            If (cmd Is Nothing) Or (cmd.Connection Is Nothing) Then Return Nothing
            Try
                Dim dt As New DataTable
                dt = dbExecutaSQLRetornaDataTable(strSQL, cmd)
                If (dt IsNot Nothing) And (dt.Rows.Count > 0) Then
                    Return New mdlInfoPaciente(dt.Rows(0))
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                Debug.Print(ex.Message)
                Throw New Exception(ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' Takes the model ByVal, unlike the agenda version. The effect is the same, because the
        ''' fields are assigned on the object the caller also holds.
        ''' </summary>
        Private Sub RemoveApostrofoObjInfoPaciente(modelo As mdlInfoPaciente)
            'remove apostrofos dos campos tipo string...
            Try
                ' Each listed field goes through LimpaStringParaSQL. An exception is swallowed by
                ' the empty Catch, leaving the failing field and those after it unchanged.
                With modelo
                    .AlteracaoPaciente = utilGenerics.LimpaStringParaSQL(.AlteracaoPaciente)
                    .CPF = utilGenerics.LimpaStringParaSQL(.CPF)
                    .Documento = utilGenerics.LimpaStringParaSQL(.Documento)
                    .DtConsulta = utilGenerics.LimpaStringParaSQL(.DtConsulta)
                    .EMail = utilGenerics.LimpaStringParaSQL(.EMail)
                    .Matricula = utilGenerics.LimpaStringParaSQL(.Matricula)
                    .NomeSegurado = utilGenerics.LimpaStringParaSQL(.NomeSegurado)
                    .Plano = utilGenerics.LimpaStringParaSQL(.Plano)
                    .SenhaSite = utilGenerics.LimpaStringParaSQL(.SenhaSite)
                    .Validade = utilGenerics.LimpaStringParaSQL(.Validade)
                End With
            Catch
            End Try
        End Sub
    End Class
End Namespace
