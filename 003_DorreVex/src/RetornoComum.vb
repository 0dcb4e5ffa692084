''' <summary>
''' Common JSON answer of the API handlers: a status code, a message and, in the three-part form,
''' the data. It serializes as Item1, Item2 (and Item3), like the Tuple answers of cmdAreaPaciente.
''' </summary>
Public Class RetornoComum(Of T1, T2)
    Inherits Tuple(Of T1, T2)

    Public Sub New(ByVal Codigo As T1, ByVal Mensagem As T2)
        MyBase.New(Codigo, Mensagem)
    End Sub
End Class

Public Class RetornoComum(Of T1, T2, T3)
    Inherits Tuple(Of T1, T2, T3)

    Public Sub New(ByVal Codigo As T1, ByVal Mensagem As T2, ByVal Dados As T3)
        MyBase.New(Codigo, Mensagem, Dados)
    End Sub
End Class
