Namespace Orms
''' <summary>
''' Record for one procedure line of a TISS guide. ObtemMembros lists the property names in
''' declaration order, the same order in which the DataRow constructor reads its columns.
''' </summary>
Public Class ClasseORMProcedimentosTISS
Inherits ClasseORMBase
'CLASSE AUTO GERADA através de Enterprise Architech. 
''' <summary>
''' Métodos importados do XML com versao 28/08/2020. Esta regra não vale para implementações feitas após esta data.
''' </summary>
Public Function ObtemMembros(Optional ByVal IdxMembro As Integer = -1) As String()

    Dim ArrStr As String()
    Dim ArrStrRes As String()
    ' The array is built anew on every call, so a caller may change the returned array without
    ' affecting later calls. Positions 0 to 15 map to these 16 names.
    ArrStr = New String() {"CodProcTISS", "CodGuiaTISS", "TipoItem", "CodItemDoctors", "CodTUSS", "DescricaoItem",
                           "QntSolicitada", "QntExecutada", "Unidade", "Tabela", "Data", "ViaAdministracao",
                           "Frequencia", "FillerInt1", "FillerInt2", "Filler"}

    ' -1 means all names. Any other index outside 0..15 throws IndexOutOfRangeException instead of
    ' returning an empty array.
    If IdxMembro = -1 Then
        Return ArrStr
    Else
        ' A one-element array keeps the return type the same in both cases, e.g. IdxMembro = 2
        ' gives {"TipoItem"}.
        ArrStrRes = New String(0) {}
        ArrStrRes(0) = ArrStr(IdxMembro)
        Return ArrStrRes
    End If

End Function
#Region "Atributos"


    ''' <summary>
    ''' Sequencia dos procedimentos TISS (da Contador)
    ''' </summary>
    ''' <remarks>Sequencia dos procedimentos TISS (da Contador)</remarks>
    Public Property CodProcTISS As Integer
    ''' <summary>
    ''' Codigo da tabela TISSGuia
    ''' </summary>
    Public Property CodGuiaTISS As Integer
    ''' <summary>
    ''' Terminologia Amb/TUSS/Outros
    ''' </summary>
    Public Property TipoItem As String
    ''' <summary>
    ''' Codigo do procedimento internamente no Doctors, o qual o TUSSMR refere-se
    ''' </summary>
    Public Property CodItemDoctors As Integer
    ''' <summary>
    ''' Codigo TUSS do proceidmento. Esclarecendo, não é o código original da tabela TUSS, mas sim o código interno que é associado a TUSS
    ''' </summary>
    Public Property CodTUSS As String
    ''' <summary>
    ''' Descricao do procedimento realizado
    ''' </summary>
    Public Property DescricaoItem As String
    ''' <summary>
    ''' Quantidade solicitada
    ''' </summary>
    Public Property QntSolicitada As Single
    ''' <summary>
    ''' Quantidade efetivamente executada do procedimento
    ''' </summary>
    Public Property QntExecutada As Single
    ''' <summary>
    ''' Unidade de apresentação
    ''' </summary>
    Public Property Unidade As String
    ''' <summary>
    ''' Tabela referenciada
    ''' </summary>
    Public Property Tabela As Short
    ''' <summary>
    ''' Data no formato aa/mm/dd
    ''' </summary>
    Public Property Data As String
    ''' <summary>
    ''' Via de administração se for uma prescrição de medicamentos
    ''' </summary>
    Public Property ViaAdministracao As String
    ''' <summary>
    ''' Intervalo de frequencia do procedimento se o mesmo for uma prescrição
    ''' </summary>
    Public Property Frequencia As String
    ''' <summary>
    ''' Campo reserverdo
    ''' </summary>
    Public Property FillerInt1 As Integer
    ''' <summary>
    ''' Campo reserverdo
    ''' </summary>
    Public Property FillerInt2 As Integer
    ''' <summary>
    ''' Campo reserverdo para utilização futura
    ''' </summary>
    Public Property Filler As String
#End Region

#Region "Métodos gerais"
    'Construtor da classe
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Construtor da classe à partir de um datarow. Assim a passagem dos valores pode ser feita automatica. (Útil para casos onde a obtenção se da por um datareader ou datatable)
    ''' </summary>
    Public Sub New(ByVal r As DataRow)
      
            ' Every column read here must exist in the row, or indexing throws ArgumentException.
            ' Numeric columns must not hold DBNull, because Convert rejects it with
            ' InvalidCastException. Text columns turn DBNull into an empty string.
            CodProcTISS = Convert.ToInt32(r("CodProcTISS"))
        
            CodGuiaTISS = Convert.ToInt32(r("CodGuiaTISS"))
        
            TipoItem = r("TipoItem").ToString()
        
            CodItemDoctors = Convert.ToInt32(r("CodItemDoctors"))
        
            CodTUSS = r("CodTUSS").ToString()
        
            DescricaoItem = r("DescricaoItem").ToString()
        
            QntSolicitada = Convert.ToSingle(r("QntSolicitada"))
        
            QntExecutada = Convert.ToSingle(r("QntExecutada"))
        
            Unidade = r("Unidade").ToString()
        
            ' Tabela is a Short, so a value outside -32768..32767 throws OverflowException on this
            ' narrowing assignment.
            Tabela = Convert.ToInt32(r("Tabela"))
        
            Data = r("Data").ToString()
        
            ViaAdministracao = r("ViaAdministracao").ToString()
        
            Frequencia = r("Frequencia").ToString()
        
            FillerInt1 = Convert.ToInt32(r("FillerInt1"))
        
            FillerInt2 = Convert.ToInt32(r("FillerInt2"))
        
            Filler = r("Filler").ToString()
            
    End Sub
    ''' <summary>
    ''' Construtor da classe utilizando um objeto já existente.
    ''' </summary>
    ''' <param name="obj">Objeto de origem a ser copiado</param>
    Public Sub New(ByVal obj As ClasseORMProcedimentosTISS)
        ' All fields are value types or immutable strings, so the copy shares no mutable state
        ' with obj. obj must not be Nothing.
        CodProcTISS = obj.CodProcTISS
        CodGuiaTISS = obj.CodGuiaTISS
        TipoItem = obj.TipoItem
        CodItemDoctors = obj.CodItemDoctors
        CodTUSS = obj.CodTUSS
        DescricaoItem = obj.DescricaoItem
        QntSolicitada = obj.QntSolicitada
        QntExecutada = obj.QntExecutada
        Unidade = obj.Unidade
        Tabela = obj.Tabela
        Data = obj.Data
        ViaAdministracao = obj.ViaAdministracao
        Frequencia = obj.Frequencia
        FillerInt1 = obj.FillerInt1
        FillerInt2 = obj.FillerInt2
        Filler = obj.Filler
    End Sub
    ''' <summary>
    ''' Método que recebe como parametro um datatable contendo as linhas da tabela Procedimentos TISS automaticamente convertendo-o para objetos ClasseProcedimentosTISS
    ''' </summary>
    ''' <param name="dt">DataTable</param>
    ''' <returns>Lista de objetos do tipo ClasseProcedimentosTISS</returns>
    Public Function ConverteDataTableToList(ByVal dt As DataTable) As List(Of ClasseORMProcedimentosTISS)
        Dim lst As New List(Of ClasseORMProcedimentosTISS)
        ' Rows keep the table's order, and an empty table gives an empty list. One row that fails
        ' conversion aborts the whole call with no partial list. Rows marked deleted cannot be
        ' read and also throw.
        For Each r As DataRow In dt.Rows
            Dim objProcedimentosTISS As New ClasseORMProcedimentosTISS(r)
            lst.Add(objProcedimentosTISS)
        Next

        Return lst
    End Function

#End Region

End Class
End Namespace
