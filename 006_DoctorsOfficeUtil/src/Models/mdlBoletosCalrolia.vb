' Groups a numeric status with its message, NsBuscado, Codigo, Nome, an isRevenda flag and a list
' of ClasseORMBoletos records.
Imports DoctorsOffice.Util.Orms

Namespace Models
Public Class mdlBoletosCalrolia

    Public Property Status As Integer

    Public Property StatusMsg As String

    Public Property NsBuscado As String

    Public Property Codigo As String


    Public Property Nome As String

    Public Property isRevenda As Boolean


    Public Property lstBoletos As List(Of ClasseORMBoletos)

End Class
End Namespace
