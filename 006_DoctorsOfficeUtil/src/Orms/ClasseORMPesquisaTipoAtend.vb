' Holds one configuration record of thirteen fields and fills it from a DataRow, from another
' instance, or row by row from a DataTable. The record pairs a code and a name with a day count,
' an integer model value, three text flags and an agenda name. ObtemMembros returns the field
' names in declared order through IClasseORM. Those names, the properties and the columns read in
' the row constructor must match one for one.
Namespace Orms

    Public Class ClasseORMPesquisaTipoAtend
        Inherits ClasseORMBase
        Implements IClasseORM
        Public Property CodPesquisaTpAtend As Integer
        Public Property CodTipoAtendimento As Integer
        Public Property TipoAtendimento As String
        ''' <summary>
        ''' DiasApos, FillerInt1 and FillerInt2 are Int16, but their row values pass through
        ''' Convert.ToInt32, so a stored number outside -32768..32767 fails on assignment.
        ''' </summary>
        Public Property DiasApos As Int16
        Public Property ModeloEnviar As Integer
        ''' <summary>
        ''' The three send flags are plain strings holding whatever text the column had; no value is
        ''' checked or converted here.
        ''' </summary>
        Public Property EnviarPesquisaSMS As String
        Public Property EnviarPesquisaZAP As String
        Public Property EnviarPesquisaEMAIL As String
        Public Property NomeAgenda As String
        Public Property FillerInt1 As Int16
        Public Property FillerInt2 As Int16
        Public Property FillerInt3 As Integer
        Public Property Filler As String

        Public Function ObtemMembros(Optional ByVal IdxMembro As Integer = -1) As String() Implements IClasseORM.ObtemMembros
            Dim resultado = New String() {
                "CodPesquisaTpAtend",
                "CodTipoAtendimento",
                "TipoAtendimento",
                "DiasApos",
                "ModeloEnviar",
                "EnviarPesquisaSMS",
                "EnviarPesquisaZAP",
                "EnviarPesquisaEMAIL",
                "NomeAgenda",
                "FillerInt1",
                "FillerInt2",
                "FillerInt3",
                "Filler"
            }
            ' With -1 all thirteen names come back; any other index gives one name, e.g. 3 gives
            ' {"DiasApos"}, and an index outside -1..12 throws IndexOutOfRangeException.
            If IdxMembro = -1 Then
                Return resultado
            Else
                Return {resultado(IdxMembro)}
            End If
        End Function


        Public Sub New()
        End Sub

        ''' <summary>
        ''' Each named column must exist, or ArgumentException is thrown. DBNull in a numeric column
        ''' throws InvalidCastException, while DBNull in a text column becomes an empty string.
        ''' </summary>
        Public Sub New(ByVal r As DataRow)
            Me.CodPesquisaTpAtend = Convert.ToInt32(r.Item("CodPesquisaTpAtend"))
            Me.CodTipoAtendimento = Convert.ToInt32(r.Item("CodTipoAtendimento"))
            Me.TipoAtendimento = r.Item("TipoAtendimento").ToString
            Me.DiasApos = Convert.ToInt32(r.Item("DiasApos"))
            Me.ModeloEnviar = Convert.ToInt32(r.Item("ModeloEnviar"))
            Me.EnviarPesquisaSMS = r.Item("EnviarPesquisaSMS").ToString
            Me.EnviarPesquisaZAP = r.Item("EnviarPesquisaZAP").ToString
            Me.EnviarPesquisaEMAIL = r.Item("EnviarPesquisaEMAIL").ToString
            Me.NomeAgenda = r.Item("NomeAgenda").ToString
            Me.FillerInt1 = Convert.ToInt32(r.Item("FillerInt1"))
            Me.FillerInt2 = Convert.ToInt32(r.Item("FillerInt2"))
            Me.FillerInt3 = Convert.ToInt32(r.Item("FillerInt3"))
            Me.Filler = r.Item("Filler").ToString

        End Sub

        ''' <summary>
        ''' Copies every property, so later changes to the copy's properties leave the source
        ''' unchanged. A Nothing argument throws NullReferenceException.
        ''' </summary>
        Public Sub New(ByVal obj As ClasseORMPesquisaTipoAtend)
            Me.CodPesquisaTpAtend = obj.CodPesquisaTpAtend
            Me.CodTipoAtendimento = obj.CodTipoAtendimento
            Me.TipoAtendimento = obj.TipoAtendimento
            Me.DiasApos = obj.DiasApos
            Me.ModeloEnviar = obj.ModeloEnviar
            Me.EnviarPesquisaSMS = obj.EnviarPesquisaSMS
            Me.EnviarPesquisaZAP = obj.EnviarPesquisaZAP
            Me.EnviarPesquisaEMAIL = obj.EnviarPesquisaEMAIL
            Me.NomeAgenda = obj.NomeAgenda
            Me.FillerInt1 = obj.FillerInt1
            Me.FillerInt2 = obj.FillerInt2
            Me.FillerInt3 = obj.FillerInt3
            Me.Filler = obj.Filler

        End Sub

        ''' <summary>
        ''' Does not read the instance's own fields; rows are converted in table order, and an empty
        ''' table gives an empty list. Any row that fails conversion stops the call without
        ''' returning a partial list.
        ''' </summary>
        Public Function ConverteDataTableToList(ByVal dt As DataTable) As List(Of ClasseORMPesquisaTipoAtend)
            Dim resultado = New List(Of ClasseORMPesquisaTipoAtend)
            For Each r As DataRow In dt.Rows
                Dim item = New ClasseORMPesquisaTipoAtend(r)
                resultado.Add(item)
            Next
            Return resultado
        End Function

    End Class

End Namespace
