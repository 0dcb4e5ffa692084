Namespace Orms
''' <summary>
''' CLASSE: PreConsulta - ORMS
''' </summary>
''' <remarks></remarks>
Public Class ClasseORMPreConsulta
    Inherits ClasseORMBase
    Implements IClasseORM
    ''' <summary>
    ''' CODIGO SERVICE PACIENTE.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property CodPaciente As Integer
    ''' <summary>
    ''' DATA DA CONSULTA
    ''' </summary>
    ''' <remarks></remarks>
    Public Property DataConsulta As String
    ''' <summary>
    ''' ATRIBUTO
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Atributo As String
    ''' <summary>
    ''' OBSERVAÇÃO
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Observacao As String
    ''' <summary>
    ''' POSIÇÃO LINHA
    ''' </summary>
    ''' <remarks></remarks>
    Public Property PosLinha As String
    ''' <summary>
    ''' POSIÇÃO DA LINHA DA PRECONSULTA DO DIA.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property PosicaoPreConsultaDia As String
    ''' <summary>
    ''' CODIGO DO MEDICO
    ''' </summary>
    ''' <remarks></remarks>
    Public Property CodMedico As Short
    ''' <summary>
    ''' CODIGO DA LINHA PRE_CONS
    ''' </summary>
    ''' <remarks></remarks>
    Public Property CodLinhaPreCons As Byte
    ''' <summary>
    ''' CODIGO DA PRE_CONS DA LINHA DEFINIDA.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property CodPreConsDia As Byte
    ''' <summary>
    ''' PRE_CONS
    ''' </summary>
    ''' <remarks></remarks>
    Public Property PreCons As String

    ''' <summary>
    ''' Retorna o nome dos membros da classe para que possa ser realizado algum procedimento interno com o auxilio da Reflection.
    ''' </summary>
    ''' <param name="IdxMembro">Default: -1. Com valor -1, retorna a lista completa com os nomes dos membros da classe, mas um valor diferente retornara apenas o elemento com o respectivo indice passado.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ObtemMembros(Optional IdxMembro As Integer = -1) As String() Implements IClasseORM.ObtemMembros
        ' The position of each name is the index IdxMembro selects, and each name must match a
        ' property name exactly for reflection lookups. Keep this list in step with the properties
        ' when adding or reordering them.
        Dim listaMembros As String() = {"CodPaciente", "DataConsulta", "Atributo", "Observacao", "PosLinha", "PosicaoPreConsultaDia", "CodMedico", "CodLinhaPreCons", "CodPreConsDia", "PreCons"}
        If IdxMembro = -1 Then
            Return listaMembros
        Else
            ' Any value other than -1 is taken as an index, so it must be 0 to 9 here; anything
            ' else throws IndexOutOfRangeException. The result is still an array, holding one
            ' name.
            Return {listaMembros(IdxMembro)}
        End If
    End Function

    ''' <summary>
    ''' CONTRUTOR DA CLASSE PADRÃO.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' CONTRUTOR DA CLASSE ORM_PRECONSULTA USANDO UMA DATAROW
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(r As DataRow)
        ' Convert.ToInt32 throws on a DBNull column, while ToString turns DBNull into an empty
        ' string. Null text columns load as "", but a null CodPaciente or CodMedico fails.
        Me.CodPaciente = Convert.ToInt32(r("CodPaciente"))
        Me.DataConsulta = r("DataConsulta").ToString()
        Me.Atributo = r("Atributo").ToString()
        Me.Observacao = r("Observacao").ToString()
        Me.PosLinha = r("PosLinha").ToString()
        Me.PosicaoPreConsultaDia = r("PosicaoPreConsultaDia").ToString()
        ' CShort throws OverflowException for values outside -32768 to 32767.
        Me.CodMedico = CShort(Convert.ToInt32(r("CodMedico")))
        Me.PreCons = r("PreCons").ToString()
    End Sub

    ''' <summary>
    ''' CONTRUTOR DA CLASSE ORM_PRECONSULTA USANDO UM OBJETO DA CLASSE ORM_PRECONSULTA
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(obj As ClasseORMPreConsulta)
        Me.CodPaciente = obj.CodPaciente
        Me.DataConsulta = obj.DataConsulta
        Me.Atributo = obj.Atributo
        Me.Observacao = obj.Observacao
        Me.PosLinha = obj.PosLinha
        Me.PosicaoPreConsultaDia = obj.PosicaoPreConsultaDia
        Me.CodMedico = obj.CodMedico
        Me.CodLinhaPreCons = obj.CodLinhaPreCons
        Me.CodPreConsDia = obj.CodPreConsDia
        Me.PreCons = obj.PreCons
    End Sub

    ''' <summary>
    ''' FUNÇÃO QUE RETORNA UMA LISTA GENERICA COM AS LINHAS DE UMA DATATABLE.
    ''' </summary>
    ''' <param name="dt">Datatable</param>
    ''' <returns>Lista de Objetos (Retorna uma lista de linhas da DataTable)</returns>
    ''' <remarks></remarks>
    Public Function ConverteDataTableToList(dt As DataTable) As List(Of ClasseORMPreConsulta)

        Dim lista As New List(Of ClasseORMPreConsulta)

        ' An empty table yields an empty list. Rows keep their table order, and a row lacking any
        ' column read by the DataRow constructor throws ArgumentException.
        For Each r As DataRow In dt.Rows()
            Dim objORM As New ClasseORMPreConsulta(r)
            lista.Add(objORM)
        Next

        Return lista

    End Function

End Class
End Namespace
