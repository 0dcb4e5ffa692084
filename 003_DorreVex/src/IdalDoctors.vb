''' <summary>
''' Data-access contract for model type T: insert, update or delete one model, each returning an
''' Integer, and run SQL text into a single model, a list or a DataTable.
''' </summary>
Public Interface IdalDoctors(Of T As {Class, New})

    Function dbInsert(ByVal modelo As T) As Integer

    Function dbUpdate(ByVal modelo As T) As Integer

    Function dbDelete(ByVal modelo As T) As Integer

    Function dbSelectToModel(ByVal strSQL As String) As T

    Function dbSelectToList(ByVal strSQL As String) As List(Of T)

    Function dbSelectToDataTable(ByVal strSQL As String) As DataTable


End Interface
