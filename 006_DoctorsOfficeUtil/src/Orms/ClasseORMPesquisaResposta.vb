' Holds one answer record of eleven fields, filled from a DataRow by column name, copied from
' another instance, or built in bulk from a DataTable one row at a time. The names returned by
' ObtemMembros match the properties and the columns read by the row constructor. All three must
' stay in step when a field changes.
Namespace Orms

    Public Class ClasseORMPesquisaResposta
        Inherits ClasseORMBase
        Implements IClasseORM
        Public Property CodPesquisaResposta As Integer
        Public Property CodPesquisa As Integer
        Public Property CodPesquisaItem As Integer
        Public Property CodPaciente As Integer
        Public Property DataHoraResposta As String
        Public Property Resposta As String
        ''' <summary>
        ''' These two fields are Int16 while the row constructor converts with Convert.ToInt32, so a
        ''' value outside the Int16 range fails on assignment.
        ''' </summary>
        Public Property FillerInt1 As Int16
        Public Property FillerInt2 As Int16
        Public Property FillerInt3 As Integer
        Public Property Filler As String
        Public Property RespostaLonga As String

        Public Function ObtemMembros(Optional ByVal IdxMembro As Integer = -1) As String() Implements IClasseORM.ObtemMembros
            Dim resultado = New String() {
                "CodPesquisaResposta",
                "CodPesquisa",
                "CodPesquisaItem",
                "CodPaciente",
                "DataHoraResposta",
                "Resposta",
                "FillerInt1",
                "FillerInt2",
                "FillerInt3",
                "Filler",
                "RespostaLonga"
            }
            ' With -1 all eleven names are returned; otherwise a single name, e.g. 5 gives
            ' {"Resposta"}, and an index outside -1..10 throws IndexOutOfRangeException.
            If IdxMembro = -1 Then
                Return resultado
            Else
                Return {resultado(IdxMembro)}
            End If
        End Function


        Public Sub New()
        End Sub

        ''' <summary>
        ''' A missing column throws ArgumentException, and DBNull in an integer column throws
        ''' InvalidCastException. Text columns store ToString, so DBNull becomes an empty string and
        ''' a date arrives as culture-formatted text.
        ''' </summary>
        Public Sub New(ByVal r As DataRow)
            Me.CodPesquisaResposta = Convert.ToInt32(r.Item("CodPesquisaResposta"))
            Me.CodPesquisa = Convert.ToInt32(r.Item("CodPesquisa"))
            Me.CodPesquisaItem = Convert.ToInt32(r.Item("CodPesquisaItem"))
            Me.CodPaciente = Convert.ToInt32(r.Item("CodPaciente"))
            Me.DataHoraResposta = r.Item("DataHoraResposta").ToString
            Me.Resposta = r.Item("Resposta").ToString
            Me.FillerInt1 = Convert.ToInt32(r.Item("FillerInt1"))
            Me.FillerInt2 = Convert.ToInt32(r.Item("FillerInt2"))
            Me.FillerInt3 = Convert.ToInt32(r.Item("FillerInt3"))
            Me.Filler = r.Item("Filler").ToString
            Me.RespostaLonga = r.Item("RespostaLonga").ToString

        End Sub

        ''' <summary>
        ''' Property-by-property copy; Nothing as the argument throws NullReferenceException.
        ''' </summary>
        Public Sub New(ByVal obj As ClasseORMPesquisaResposta)
            Me.CodPesquisaResposta = obj.CodPesquisaResposta
            Me.CodPesquisa = obj.CodPesquisa
            Me.CodPesquisaItem = obj.CodPesquisaItem
            Me.CodPaciente = obj.CodPaciente
            Me.DataHoraResposta = obj.DataHoraResposta
            Me.Resposta = obj.Resposta
            Me.FillerInt1 = obj.FillerInt1
            Me.FillerInt2 = obj.FillerInt2
            Me.FillerInt3 = obj.FillerInt3
            Me.Filler = obj.Filler
            Me.RespostaLonga = obj.RespostaLonga

        End Sub

        ''' <summary>
        ''' Keeps row order and ignores the instance it is called on; an empty table gives an empty
        ''' list, and a row that fails conversion aborts the whole call.
        ''' </summary>
        Public Function ConverteDataTableToList(ByVal dt As DataTable) As List(Of ClasseORMPesquisaResposta)
            Dim resultado = New List(Of ClasseORMPesquisaResposta)
            For Each r As DataRow In dt.Rows
                Dim item = New ClasseORMPesquisaResposta(r)
                resultado.Add(item)
            Next
            Return resultado
        End Function

    End Class

End Namespace
