''' <summary>
''' Contract for turning the rows of a DataTable into a List of model type T.
''' </summary>
Public Interface ImdlDoctors (Of T As {Class, New}) 
    Function ConverteDataTableToList(ByVal dt As DataTable) As List(Of T)
End Interface
