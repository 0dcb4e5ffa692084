' Maps one image record between a DataTable row and a typed object, and lists the record's column
' names for the ClasseORMBase/IClasseORM machinery. The DataRow constructor reads each column by a
' name matching its property, ConverteDataTableToList applies it to every row, and ObtemMembros
' returns those same names in declaration order. Adding a column therefore means updating the
' properties, the name array, the DataRow constructor and the copy constructor together.
Imports System.Collections.Generic
Imports PribeVio

Namespace Orms
Public Class ClasseORMImagens
    Inherits ClasseORMBase
    Implements DoctorsOffice.Util.Orms.IClasseORM
    Public Property CodImagem As Integer
    Public Property GUID As String
    Public Property TipoImagem As String
    Public Property NomeArquivo As String
    Public Property CaminhoArquivo As String
    Public Property Titulo As String
    Public Property CodObsGeral As Integer
    Public Property CodPaciente As Integer
    Public Property CodDonoImagem As Integer
    Public Property ChaveDonoImagem As String
    Public Property Data As String
    Public Property Hora As String
    Public Property UsuariosPermitidos As String
    Public Property TipoLocal As String
    Public Property LocalArmazenagem As String
    Public Property LabelArquivamento As String
    Public Property Extensao As String
    Public Property Thumnail As String
    Public Property Usuario As String
    Public Property UsuarioDono As String
    Public Property Filler As String
    Public Property FillerInt1 As Integer
    Public Property FillerInt2 As Integer

    ''' <summary>
    ''' Passing -1 returns all 23 names; any other index returns a one-element array, so 2 yields
    ''' {"TipoImagem"}. An index outside 0..22 throws IndexOutOfRangeException.
    ''' </summary>
    Function ObtemMembros(Optional ByVal IdxMembro As Integer = -1) As String() Implements IClasseORM.ObtemMembros
        Dim v() As String = {"CodImagem", "GUID", "TipoImagem", "NomeArquivo", "CaminhoArquivo", "Titulo", _
         "CodObsGeral", "CodPaciente", "CodDonoImagem", "ChaveDonoImagem", "Data", "Hora", "UsuariosPermitidos", _
         "TipoLocal", "LocalArmazenagem", "LabelArquivamento", "Extensao", "Thumnail", "Usuario", "UsuarioDono", "Filler", "FillerInt1", "FillerInt2"}
        If IdxMembro = -1 Then
            Return v
        Else
            Return New String() {v(IdxMembro)}
        End If
    End Function

    ''' <summary>
    ''' Leaves every property at its default (0 or Nothing), which lets callers create an instance
    ''' just to reach ObtemMembros or ConverteDataTableToList.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Reads nothing from the current instance; it builds a fresh object per row in table order,
    ''' and an empty table gives an empty list.
    ''' </summary>
    Public Function ConverteDataTableToList(dt As DataTable) As List(Of DoctorsOffice.Util.Orms.ClasseORMImagens)
        Dim lst As New List(Of DoctorsOffice.Util.Orms.ClasseORMImagens)
        For Each dr As DataRow In dt.Rows
            Dim obj As New DoctorsOffice.Util.Orms.ClasseORMImagens(dr)
            lst.Add(obj)
        Next
        Return lst
    End Function
    ''' <summary>
    ''' Every column named below must exist in the row or the indexer throws ArgumentException.
    ''' DBNull in a string column becomes an empty string through ToString, but DBNull in an Integer
    ''' column makes Convert.ToInt32 throw InvalidCastException.
    ''' </summary>
    Public Sub New(ByVal r As DataRow)
        Me.CodImagem = Convert.ToInt32(r("CodImagem"))
        Me.GUID = r("GUID").ToString
        Me.TipoImagem = r("TipoImagem").ToString
        Me.NomeArquivo = r("NomeArquivo").ToString
        Me.CaminhoArquivo = r("CaminhoArquivo").ToString
        Me.Titulo = r("Titulo").ToString
        Me.CodObsGeral = Convert.ToInt32(r("CodObsGeral"))
        Me.CodPaciente = Convert.ToInt32(r("CodPaciente"))
        Me.CodDonoImagem = Convert.ToInt32(r("CodDonoImagem"))
        Me.ChaveDonoImagem = r("ChaveDonoImagem").ToString
        Me.Data = r("Data").ToString
        Me.Hora = r("Hora").ToString
        Me.UsuariosPermitidos = r("UsuariosPermitidos").ToString
        Me.TipoLocal = r("TipoLocal").ToString
        Me.LocalArmazenagem = r("LocalArmazenagem").ToString
        Me.LabelArquivamento = r("LabelArquivamento").ToString
        Me.Extensao = r("Extensao").ToString
        Me.Thumnail = r("Thumnail").ToString
        Me.Usuario = r("Usuario").ToString
        Me.UsuarioDono = r("UsuarioDono").ToString
        Me.Filler = r("Filler").ToString
        Me.FillerInt1 = Convert.ToInt32(r("FillerInt1"))
        Me.FillerInt2 = Convert.ToInt32(r("FillerInt2"))
    End Sub
    ''' <summary>
    ''' Copies all 23 properties one by one, so a property missing from this list would keep its
    ''' default in the copy.
    ''' </summary>
    Public Sub New(ByVal obj As DoctorsOffice.Util.Orms.ClasseORMImagens)
        Me.CodImagem = obj.CodImagem
        Me.GUID = obj.GUID
        Me.TipoImagem = obj.TipoImagem
        Me.NomeArquivo = obj.NomeArquivo
        Me.CaminhoArquivo = obj.CaminhoArquivo
        Me.Titulo = obj.Titulo
        Me.CodObsGeral = obj.CodObsGeral
        Me.CodPaciente = obj.CodPaciente
        Me.CodDonoImagem = obj.CodDonoImagem
        Me.ChaveDonoImagem = obj.ChaveDonoImagem
        Me.Data = obj.Data
        Me.Hora = obj.Hora
        Me.UsuariosPermitidos = obj.UsuariosPermitidos
        Me.TipoLocal = obj.TipoLocal
        Me.LocalArmazenagem = obj.LocalArmazenagem
        Me.LabelArquivamento = obj.LabelArquivamento
        Me.Extensao = obj.Extensao
        Me.Thumnail = obj.Thumnail
        Me.Usuario = obj.Usuario
        Me.UsuarioDono = obj.UsuarioDono
        Me.Filler = obj.Filler
        Me.FillerInt1 = obj.FillerInt1
        Me.FillerInt2 = obj.FillerInt2
    End Sub

End Class
End Namespace
