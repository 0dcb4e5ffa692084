' Holds one image record and builds it from an ADO.NET DataRow whose column names match the
' properties. ConverteDataTableToList turns each row of a DataTable into an instance through the
' DataRow constructor and keeps the table's row order. The parameterless constructor leaves every
' property at its type default. Integer columns are read as text and then parsed, so one bad row
' stops the whole conversion.
Imports CALROLIA.Model.Util

Namespace CALROLIA.Model
Public Class mdlImagens
    Inherits mdlBase
    Implements ImdlDoctors(Of mdlImagens)

#Region "Atributos"
    Public Property CodImagem As Integer
    Public Property GUID As String
    Public Property TipoImagem As String
    Public Property NomeArquivo As String
    Public Property CaminhoArquivo As String
    Public Property Titulo As String
    Public Property CodObsGeral As Integer
    Public Property CodPaciente As Integer
    Public Property CodDonoImagem As String
    Public Property ChaveDonoImagem As String
    Public Property Data As String
    Public Property Hora As String
    Public Property UsuariosPermitidos As String
    Public Property TipoLocal As String
    Public Property LocalArmazenagem As String
    Public Property LabelArquivamento As String
    Public Property Extensao As String
    Public Property Filler As String
    Public Property FillerInt1 As Integer
    Public Property FillerInt2 As Integer

#End Region

#Region "Construtores"

    Public Sub New()

    End Sub

    Public Sub New(r As DataRow)
        ' Each Integer column is turned into a string and then parsed. A DBNull column becomes an
        ' empty string, and Convert.ToInt32 rejects that with a FormatException.
        Me.CodImagem = Convert.ToInt32(r("CODIMAGEM").ToString())
        Me.GUID = r("GUID").ToString()
        Me.TipoImagem = r("TipoImagem").ToString()
        Me.NomeArquivo = r("NomeArquivo").ToString()
        Me.CaminhoArquivo = r("CaminhoArquivo").ToString()
        Me.Titulo = r("Titulo").ToString()
        Me.CodObsGeral = Convert.ToInt32(r("CodObsGeral").ToString())
        Me.CodPaciente = Convert.ToInt32(r("CodPaciente").ToString())
        ' The value is parsed as an integer and then stored in a String property, so it is
        ' normalised: for example " 007" becomes 7 and is stored as "7".
        Me.CodDonoImagem = Convert.ToInt32(r("CodDonoImagem").ToString())
        Me.ChaveDonoImagem = r("ChaveDonoImagem").ToString()
        Me.Data = r("Data").ToString()
        Me.Hora = r("Hora").ToString()
        Me.UsuariosPermitidos = r("UsuariosPermitidos").ToString()
        Me.TipoLocal = r("TipoLocal").ToString()
        Me.LocalArmazenagem = r("LocalArmazenagem").ToString()
        Me.LabelArquivamento = r("LabelArquivamento").ToString()
        Me.Extensao = r("Extensao").ToString()
        Me.Filler = r("Filler").ToString()
        Me.FillerInt1 = Convert.ToInt32(r("FillerInt1").ToString())
        Me.FillerInt2 = Convert.ToInt32(r("FillerInt2").ToString())
    End Sub

#End Region

    Public Function ConverteDataTableToList(ByVal dt As System.Data.DataTable) As System.Collections.Generic.List(Of mdlImagens) Implements ImdlDoctors(Of mdlImagens).ConverteDataTableToList
        Dim lstImagens As New List(Of mdlImagens)
        ' An empty table gives an empty list. If any row fails to convert, the exception leaves
        ' the method and no list is returned. The method uses no state of the instance it is
        ' called on.
        For Each row As DataRow In dt.Rows
            Dim Imagens = New mdlImagens(row)
            lstImagens.Add(Imagens)
        Next
        Return lstImagens
    End Function

End Class
End Namespace
