' Maps one tag record between a DataRow and typed properties, with ClasseORMBase and IClasseORM
' supplying the shared ORM contract. ObtemMembros lists the column names in the same order as the
' properties. The DataRow constructor reads each column by that name, and ConverteDataTableToList
' applies that constructor row by row. A copy constructor fills a new instance property by
' property from an existing one.
Imports PEUtil

Namespace Orms
Public Class ClasseORMTags
    Inherits ClasseORMBase
    Implements IClasseORM

    Public Property CodTag As Int32
    Public Property GUID As String
    Public Property TipoTag As String
    Public Property CodDonoTag As Int32
    Public Property CodPaciente As Int32
    Public Property ChaveDonoTag As String
    Public Property Data As String
    Public Property Hora As String
    Public Property Tag As String
    Public Property TagFonetica As String
    Public Property Score As Int32
    Public Property Medico As String
    Public Property Usuario As String
    Public Property TagInterna As String
    Public Property GrupoUsuario As String
    Public Property Filler As String

    ''' <summary>
    ''' An IdxMembro of -1 returns the whole list. Any other value returns a one-element array
    ''' holding the name at that position, so 10 gives {"Score"}. A value outside 0 to 15 raises
    ''' IndexOutOfRangeException.
    ''' </summary>
    Public Function ObtemMembros(Optional IdxMembro As Int32 = -1) As String() Implements IClasseORM.ObtemMembros
        Dim membros As String() = New String() _
            {"CodTag",
             "GUID",
             "TipoTag",
             "CodDonoTag",
             "CodPaciente",
             "ChaveDonoTag",
             "Data",
             "Hora",
             "Tag",
             "TagFonetica",
             "Score",
             "Medico",
             "Usuario",
             "TagInterna",
             "GrupoUsuario",
             "Filler"}
        If IdxMembro = -1 Then Return membros
        Return New String() {membros(IdxMembro)}
    End Function

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Every named column must exist in the row, or the indexer throws. DBNull in a string column
    ''' becomes an empty string. DBNull in CodTag, CodDonoTag, CodPaciente or Score makes
    ''' Convert.ToInt32 throw.
    ''' </summary>
    Public Sub New(r As DataRow)
        CodTag = Convert.ToInt32(r("CodTag"))
        GUID = r("GUID").ToString()
        TipoTag = r("TipoTag").ToString()
        CodDonoTag = Convert.ToInt32(r("CodDonoTag"))
        CodPaciente = Convert.ToInt32(r("CodPaciente"))
        ChaveDonoTag = r("ChaveDonoTag").ToString()
        Data = r("Data").ToString()
        Hora = r("Hora").ToString()
        Tag = r("Tag").ToString()
        TagFonetica = r("TagFonetica").ToString()
        Score = Convert.ToInt32(r("Score"))
        Medico = r("Medico").ToString()
        Usuario = r("Usuario").ToString()
        TagInterna = r("TagInterna").ToString()
        GrupoUsuario = r("GrupoUsuario").ToString()
        Filler = r("Filler").ToString()
    End Sub

    Public Sub New(obj As ClasseORMTags)
        CodTag = obj.CodTag
        GUID = obj.GUID
        TipoTag = obj.TipoTag
        CodDonoTag = obj.CodDonoTag
        CodPaciente = obj.CodPaciente
        ChaveDonoTag = obj.ChaveDonoTag
        Data = obj.Data
        Hora = obj.Hora
        Tag = obj.Tag
        TagFonetica = obj.TagFonetica
        Score = obj.Score
        Medico = obj.Medico
        Usuario = obj.Usuario
        TagInterna = obj.TagInterna
        GrupoUsuario = obj.GrupoUsuario
        Filler = obj.Filler
    End Sub

    ''' <summary>
    ''' This is an instance method, so callers need an instance, even a blank one from New(). Rows
    ''' keep table order, and an empty table yields an empty list.
    ''' </summary>
    Public Function ConverteDataTableToList(dt As DataTable) As List(Of ClasseORMTags)
        Dim l As New List(Of ClasseORMTags)
        For Each r As DataRow In dt.Rows
            Dim obj As New ClasseORMTags(r)
            l.Add(obj)
        Next
        Return l
    End Function

End Class
End Namespace
