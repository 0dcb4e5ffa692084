' Turns rows of a data table into typed objects and lists of them. The row constructor reads each
' column by name. Integer columns go through Convert.ToInt32 and text columns through ToString.
' ConverteDataTableToList applies that constructor to every row in order. ObtemMembros exposes the
' same column names in property order, and the copy constructor duplicates an existing object
' field by field.
Namespace Orms
Public Class ClasseORMEspera
    Inherits ClasseORMBase

    Public Property IDSeq As Integer
    Public Property CodEspera As Integer
    Public Property Data As String
    Public Property Hora As String
    Public Property TipoPessoa As String
    Public Property Status As String
    Public Property Ordem As Integer
    Public Property Medico As String
    Public Property NomePaciente As String
    Public Property CodPaciente As Integer
    Public Property CodVisita As Integer
    Public Property CodConvenio As Short
    Public Property TipoAtendimento As String
    Public Property Urgente As String
    Public Property HoraMarcada As String
    Public Property DataRetirada As String
    Public Property HoraRetirada As String
    Public Property UsuarioRetirada As String
    Public Property StatusEspera As String
    Public Property Lida As String
    Public Property Prioridade As String
    Public Property Filler As String
    Public Property FillerInt1 As Integer
    Public Property FillerInt2 As Integer
    Public Property Observacao As String

    Public Function ObtemMembros(Optional ByVal IdxMembro As Integer = -1) As String()
        ' Names are listed in property declaration order and match the columns read by the row
        ' constructor, so a new property must be added to this array, the constructor and the copy
        ' constructor together.
        Dim e() As String = {"IDSeq", "CodEspera", "Data", "Hora", "TipoPessoa", "Status", "Ordem", "Medico", "NomePaciente", "CodPaciente", "CodVisita", "CodConvenio", "TipoAtendimento", "Urgente", "HoraMarcada", "DataRetirada", "HoraRetirada", "UsuarioRetirada", "StatusEspera", "Lida", "Prioridade", "Filler", "FillerInt1", "FillerInt2", "Observacao"}
        If IdxMembro = -1 Then
            Return e
        Else
            ' Any value other than -1 must lie in 0 to 24, else an IndexOutOfRangeException is
            ' raised; for example, 2 returns the one-element array {"Data"}.
            Return {e(IdxMembro)}
        End If
    End Function

    Public Sub New()
    End Sub
    ''' <summary>
    ''' Every named column must exist in the row, or the DataRow indexer throws. A DBNull text
    ''' column becomes an empty string, but a DBNull numeric column makes Convert.ToInt32 throw.
    ''' </summary>
    Public Sub New(ByVal r As DataRow)
        Me.IDSeq = Convert.ToInt32(r("IDSeq"))
        Me.CodEspera = Convert.ToInt32(r("CodEspera"))
        Me.Data = r("Data").ToString()
        Me.Hora = r("Hora").ToString()
        Me.TipoPessoa = r("TipoPessoa").ToString()
        Me.Status = r("Status").ToString()
        Me.Ordem = Convert.ToInt32(r("Ordem"))
        Me.Medico = r("Medico").ToString()
        Me.NomePaciente = r("NomePaciente").ToString()
        Me.CodPaciente = Convert.ToInt32(r("CodPaciente"))
        Me.CodVisita = Convert.ToInt32(r("CodVisita"))
        ' The value is read as Int32 and then narrowed, so a stored 40000 passes the first
        ' conversion but CShort raises an OverflowException.
        Me.CodConvenio = CShort(Convert.ToInt32(r("CodConvenio")))
        Me.TipoAtendimento = r("TipoAtendimento").ToString()
        Me.Urgente = r("Urgente").ToString()
        Me.HoraMarcada = r("HoraMarcada").ToString()
        Me.DataRetirada = r("DataRetirada").ToString()
        Me.HoraRetirada = r("HoraRetirada").ToString()
        Me.UsuarioRetirada = r("UsuarioRetirada").ToString()
        Me.StatusEspera = r("StatusEspera").ToString()
        Me.Lida = r("Lida").ToString()
        Me.Prioridade = r("Prioridade").ToString()
        Me.Filler = r("Filler").ToString()
        Me.FillerInt1 = Convert.ToInt32(r("FillerInt1"))
        Me.FillerInt2 = Convert.ToInt32(r("FillerInt2"))
        Me.Observacao = r("Observacao").ToString()
    End Sub
    ''' <summary>
    ''' Strings are immutable, so copying references still leaves the two objects independent; a
    ''' Nothing argument throws on the first read.
    ''' </summary>
    Public Sub New(ByVal obj As ClasseORMEspera)
        Me.IDSeq = obj.IDSeq
        Me.CodEspera = obj.CodEspera
        Me.Data = obj.Data
        Me.Hora = obj.Hora
        Me.TipoPessoa = obj.TipoPessoa
        Me.Status = obj.Status
        Me.Ordem = obj.Ordem
        Me.Medico = obj.Medico
        Me.NomePaciente = obj.NomePaciente
        Me.CodPaciente = obj.CodPaciente
        Me.CodVisita = obj.CodVisita
        Me.CodConvenio = obj.CodConvenio
        Me.TipoAtendimento = obj.TipoAtendimento
        Me.Urgente = obj.Urgente
        Me.HoraMarcada = obj.HoraMarcada
        Me.DataRetirada = obj.DataRetirada
        Me.HoraRetirada = obj.HoraRetirada
        Me.UsuarioRetirada = obj.UsuarioRetirada
        Me.StatusEspera = obj.StatusEspera
        Me.Lida = obj.Lida
        Me.Prioridade = obj.Prioridade
        Me.Filler = obj.Filler
        Me.FillerInt1 = obj.FillerInt1
        Me.FillerInt2 = obj.FillerInt2
        Me.Observacao = obj.Observacao
    End Sub

    ''' <summary>
    ''' Me is never used, so any instance, even one built by New(), can convert a table. An empty
    ''' table yields an empty list, and one bad row aborts the whole call with no partial list.
    ''' </summary>
    Public Function ConverteDataTableToList(ByVal dt As DataTable) As List(Of ClasseORMEspera)
        Dim lst As New List(Of ClasseORMEspera)()
        Dim o As ClasseORMEspera
        For Each r As DataRow In dt.Rows
            o = New ClasseORMEspera(r)
            lst.Add(o)
        Next
        Return lst
    End Function

End Class
End Namespace
