' Maps rows of a table whose sixteen columns are named in ObtemMembros to typed objects. The
' DataRow constructor reads each column under its property's name. The copy constructor duplicates
' an existing object. ConverteDataTableToList runs the DataRow constructor over a whole table.
Imports System.Data.Common
Imports DoctorsOffice.Util.Base

Namespace Orms
Public Class ClasseORMCotacao
    Inherits ClasseORMBase
     Public Property IDSeq As Integer
     Public Property GUID As String
     Public Property DataAbriu As String
     Public Property HoraAbriu As String
     Public Property UserAbriu As String
     Public Property DataLimite As String
     Public Property Status As String
     Public Property DataUltAlteracao As String
     Public Property HoraUltAlteracao As String
     Public Property UserUltAlteracao As String
     Public Property CodObsGeral As Integer
     Public Property Versao As Int16
     Public Property CodOnline As String
     Public Property Filler As String
     Public Property FillerInt As Integer
     Public Property FillerFloat As Single

    ''' <summary>
    ''' With the default -1 this returns all sixteen names in property declaration order. Any other
    ''' index returns a one-element array holding the name at that zero-based position, so 6 gives
    ''' {"Status"}. Values outside 0 to 15 throw IndexOutOfRangeException.
    ''' </summary>
    Public Function ObtemMembros(Optional ByVal IdxMembro As Integer = -1) As String()
        Dim Membros As String() = New String(15) {"IDSeq", "GUID", "DataAbriu", "HoraAbriu", "UserAbriu", "DataLimite", _
            "Status", "DataUltAlteracao", "HoraUltAlteracao", "UserUltAlteracao", _
            "CodObsGeral", "Versao", "CodOnline", "Filler", _
            "FillerInt", "FillerFloat" _
        }

        If Not IdxMembro = -1 Then
            Return New String(0) {Membros(IdxMembro)}
        Else
            Return Membros
        End If
    End Function

    Public Sub New()
    End Sub
    ''' <summary>
    ''' Every listed column must be in the row or the indexer throws. A DBNull in a text column
    ''' becomes an empty string through ToString, but a DBNull in a numeric column makes Convert
    ''' throw InvalidCastException.
    ''' </summary>
    Public Sub New(r As DataRow)
        IDSeq = Convert.ToInt32(r("IDSeq"))
         GUID = r("GUID").ToString()
         DataAbriu = r("DataAbriu").ToString()
         HoraAbriu = r("HoraAbriu").ToString()
         UserAbriu = r("UserAbriu").ToString()
         DataLimite = r("DataLimite").ToString()
         Status = r("Status").ToString()
         DataUltAlteracao = r("DataUltAlteracao").ToString()
         HoraUltAlteracao = r("HoraUltAlteracao").ToString()
         UserUltAlteracao = r("UserUltAlteracao").ToString()
         CodObsGeral = Convert.ToInt32(r("CodObsGeral"))
         ' Versao is Int16, so the Int32 read here must lie between -32768 and 32767 or the
         ' assignment fails.
         Versao = Convert.ToInt32(r("Versao"))
         CodOnline = r("CodOnline").ToString()
         Filler = r("Filler").ToString()
         FillerInt = Convert.ToInt32(r("FillerInt"))
         FillerFloat = Convert.ToSingle(r("FillerFloat"))
     End Sub
    ''' <summary>
    ''' Copies every property. All of them are value types or immutable strings, so later changes to
    ''' either object leave the other unchanged.
    ''' </summary>
    Public Sub New(obj As ClasseORMCotacao)
        IDSeq = obj.IDSeq
        GUID = obj.GUID
        DataAbriu = obj.DataAbriu
        HoraAbriu = obj.HoraAbriu
        UserAbriu = obj.UserAbriu
        DataLimite = obj.DataLimite
        Status = obj.Status
        DataUltAlteracao = obj.DataUltAlteracao
        HoraUltAlteracao = obj.HoraUltAlteracao
        UserUltAlteracao = obj.UserUltAlteracao
        CodObsGeral = obj.CodObsGeral
        Versao = obj.Versao
        CodOnline = obj.CodOnline
        Filler = obj.Filler
        FillerInt = obj.FillerInt
        FillerFloat = obj.FillerFloat
    End Sub

    ''' <summary>
    ''' Uses no state of the instance it is called on. Rows become objects in table order, and an
    ''' empty table gives an empty list. If any row fails in the DataRow constructor, the whole call
    ''' throws and returns no partial list.
    ''' </summary>
    Public Function ConverteDataTableToList(dt As DataTable) As List(Of ClasseORMCotacao)
        Dim LstRetorno As New List(Of ClasseORMCotacao)
        For Each drCotacao As DataRow In dt.Rows
            Dim objCotacao As New ClasseORMCotacao(drCotacao)
            LstRetorno.Add(objCotacao)
        Next
        Return LstRetorno
    End Function
End Class
End Namespace
