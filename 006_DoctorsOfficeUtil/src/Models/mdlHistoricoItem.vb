' Holds one patient history entry. It links patient and doctor codes to a dated history text with
' an attribute, a note, a line position and a history number.
Namespace Models
    Public Class mdlHistoricoItem
        Public Property CodPaciente As Integer
        Public Property DataHistorico As String
        Public Property Atributo As String
        Public Property Obs As String
        Public Property PosLinha As Integer
        Public Property NumHistorico As Integer
        Public Property CodMedico As Integer
        Public Property Historico As String

        Public Sub New()

        End Sub
    End Class
End Namespace
