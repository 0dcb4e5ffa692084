' Holds one attachment record as a flat set of properties and moves it between ADO.NET data and
' objects. A DataRow is read column by column into a new instance, a DataTable becomes a list by
' building one instance per row, and an existing instance can be copied field by field.
' ObtemMembros gives the property names in declaration order, so callers can address members by
' name or by position. That name list, the property declarations and the DataRow column names must
' be kept in step when a field is added or renamed.
Namespace Orms
Public Class ClasseORMAnexos
    Inherits ClasseORMBase
    Implements IClasseORM

    ''' <summary>
    ''' Properties mirror columns one to one; dates and times such as DataInsercao and HoraInsercao
    ''' stay strings, stored exactly as read with no parsing or format check.
    ''' </summary>
    Public Property IdSeq As Integer
    Public Property [Status] As String
    Public Property TituloAnexo As String
    Public Property ExtensaoAnexo As String
    ''' <summary>
    ''' The constructor reads this column with Convert.ToInt32 and narrows it on assignment, so a
    ''' stored value outside -32768 to 32767 raises an OverflowException.
    ''' </summary>
    Public Property TipoAnexo As Short
    Public Property NomeArquivo As String
    Public Property CaminhoArquivo As String
    Public Property Permissao As String
    Public Property CodDonoAnexo As Integer
    Public Property CodPaciente As Integer
    Public Property ChaveHistorico As String
    Public Property Assinado As String
    Public Property NomeCertificado As String
    Public Property DataAssinatura As String
    Public Property HoraAssinatura As String
    Public Property DocumentoAssinante As String
    Public Property CodUsuarioAssinou As Integer
    Public Property Medico As String
    Public Property DataInsercao As String
    Public Property HoraInsercao As String
    Public Property DataAteracao As String
    Public Property HoraAteracao As String
    Public Property UsrInsercao As String
    Public Property UsrAlteracao As String
    Public Property FillerChave1 As Integer
    Public Property FillerInt1 As Integer
    Public Property FillerInt2 As Integer
    Public Property FillerInt3 As Integer
    Public Property EnviadoEmail As String
    Public Property Compartilhado As String
    Public Property Impresso As String
    Public Property AcessadoOnline As String
    Public Property FlagAnexo As String
    Public Property CodAcesso As String
    Public Property InseridoHistorico As String
    Public Property MedicamentosDispensados As String
    Public Property SenhaITI As String
    Public Property Filler As String
    Public Property Resumo As String
    Public Function ObtemMembros(Optional IdxMembro As Integer = -1) As String() Implements IClasseORM.ObtemMembros
        ' The array is built anew on each call, so a caller that changes the returned array does
        ' not affect later calls.
        Dim membros = {"IdSeq", "Status", "TituloAnexo", "ExtensaoAnexo", "TipoAnexo", _
                       "NomeArquivo", "CaminhoArquivo", "Permissao", "CodDonoAnexo", _
                       "CodPaciente", "ChaveHistorico", "Assinado", "NomeCertificado", _
                       "DataAssinatura", "HoraAssinatura", "DocumentoAssinante", _
                       "CodUsuarioAssinou", "Medico", "DataInsercao", "HoraInsercao", _
                       "DataAteracao", "HoraAteracao", "UsrInsercao", "UsrAlteracao", _
                       "FillerChave1", "FillerInt1", "FillerInt2", "FillerInt3", _
                       "EnviadoEmail", "Compartilhado", "Impresso", "AcessadoOnline", _
                       "FlagAnexo", "CodAcesso", "InseridoHistorico", "MedicamentosDispensados", _
                       "SenhaITI", "Filler", "Resumo"}

        ' The default -1 returns all 39 names; any other index returns a one-element array, e.g. 2
        ' gives {"TituloAnexo"}, and an index below -1 or above 38 throws
        ' IndexOutOfRangeException.
        If (IdxMembro = -1) Then
            Return membros
        Else
            Return {membros(IdxMembro)}
        End If
    End Function

    ''' <summary>
    ''' Leaves every string property Nothing and every numeric property 0.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Each named column must exist in the row's table or the indexer throws ArgumentException.
    ''' Nulls are handled unevenly: DBNull in a string column becomes an empty string through
    ''' ToString, while DBNull in a numeric column makes Convert.ToInt32 throw InvalidCastException.
    ''' </summary>
    Public Sub New(ByVal r As DataRow)
        Me.IdSeq = Convert.ToInt32(r("IdSeq"))
        Me.Status = r("Status").ToString()
        Me.TituloAnexo = r("TituloAnexo").ToString()
        Me.ExtensaoAnexo = r("ExtensaoAnexo").ToString()
        Me.TipoAnexo = Convert.ToInt32(r("TipoAnexo"))
        Me.NomeArquivo = r("NomeArquivo").ToString()
        Me.CaminhoArquivo = r("CaminhoArquivo").ToString()
        Me.Permissao = r("Permissao").ToString()
        Me.CodDonoAnexo = Convert.ToInt32(r("CodDonoAnexo"))
        Me.CodPaciente = Convert.ToInt32(r("CodPaciente"))
        Me.ChaveHistorico = r("ChaveHistorico").ToString()
        Me.Assinado = r("Assinado").ToString()
        Me.NomeCertificado = r("NomeCertificado").ToString()
        Me.DataAssinatura = r("DataAssinatura").ToString()
        Me.HoraAssinatura = r("HoraAssinatura").ToString()
        Me.DocumentoAssinante = r("DocumentoAssinante").ToString()
        Me.CodUsuarioAssinou = Convert.ToInt32(r("CodUsuarioAssinou"))
        Me.Medico = r("Medico").ToString()
        Me.DataInsercao = r("DataInsercao").ToString()
        Me.HoraInsercao = r("HoraInsercao").ToString()
        Me.DataAteracao = r("DataAteracao").ToString()
        Me.HoraAteracao = r("HoraAteracao").ToString()
        Me.UsrInsercao = r("UsrInsercao").ToString()
        Me.UsrAlteracao = r("UsrAlteracao").ToString()
        Me.FillerChave1 = Convert.ToInt32(r("FillerChave1"))
        Me.FillerInt1 = Convert.ToInt32(r("FillerInt1"))
        Me.FillerInt2 = Convert.ToInt32(r("FillerInt2"))
        Me.FillerInt3 = Convert.ToInt32(r("FillerInt3"))
        Me.EnviadoEmail = r("EnviadoEmail").ToString()
        Me.Compartilhado = r("Compartilhado").ToString()
        Me.Impresso = r("Impresso").ToString()
        Me.AcessadoOnline = r("AcessadoOnline").ToString()
        Me.FlagAnexo = r("FlagAnexo").ToString()
        Me.CodAcesso = r("CodAcesso").ToString()
        Me.InseridoHistorico = r("InseridoHistorico").ToString()
        Me.MedicamentosDispensados = r("MedicamentosDispensados").ToString()
        Me.SenhaITI = r("SenhaITI").ToString()
        Me.Filler = r("Filler").ToString()
        Me.Resumo = r("Resumo").ToString()
    End Sub

    ''' <summary>
    ''' Copies every property one by one; strings are shared by reference but are immutable, so
    ''' later assignments on either instance leave the other unchanged. Passing Nothing throws
    ''' NullReferenceException on the first assignment.
    ''' </summary>
    Public Sub New(ByVal obj As ClasseORMAnexos)
        Me.IdSeq = obj.IdSeq
        Me.Status = obj.Status
        Me.TituloAnexo = obj.TituloAnexo
        Me.ExtensaoAnexo = obj.ExtensaoAnexo
        Me.TipoAnexo = obj.TipoAnexo
        Me.NomeArquivo = obj.NomeArquivo
        Me.CaminhoArquivo = obj.CaminhoArquivo
        Me.Permissao = obj.Permissao
        Me.CodDonoAnexo = obj.CodDonoAnexo
        Me.CodPaciente = obj.CodPaciente
        Me.ChaveHistorico = obj.ChaveHistorico
        Me.Assinado = obj.Assinado
        Me.NomeCertificado = obj.NomeCertificado
        Me.DataAssinatura = obj.DataAssinatura
        Me.HoraAssinatura = obj.HoraAssinatura
        Me.DocumentoAssinante = obj.DocumentoAssinante
        Me.CodUsuarioAssinou = obj.CodUsuarioAssinou
        Me.Medico = obj.Medico
        Me.DataInsercao = obj.DataInsercao
        Me.HoraInsercao = obj.HoraInsercao
        Me.DataAteracao = obj.DataAteracao
        Me.HoraAteracao = obj.HoraAteracao
        Me.UsrInsercao = obj.UsrInsercao
        Me.UsrAlteracao = obj.UsrAlteracao
        Me.FillerChave1 = obj.FillerChave1
        Me.FillerInt1 = obj.FillerInt1
        Me.FillerInt2 = obj.FillerInt2
        Me.FillerInt3 = obj.FillerInt3
        Me.EnviadoEmail = obj.EnviadoEmail
        Me.Compartilhado = obj.Compartilhado
        Me.Impresso = obj.Impresso
        Me.AcessadoOnline = obj.AcessadoOnline
        Me.FlagAnexo = obj.FlagAnexo
        Me.CodAcesso = obj.CodAcesso
        Me.InseridoHistorico = obj.InseridoHistorico
        Me.MedicamentosDispensados = obj.MedicamentosDispensados
        Me.SenhaITI = obj.SenhaITI
        Me.Filler = obj.Filler
        Me.Resumo = obj.Resumo
    End Sub

    ''' <summary>
    ''' Does not read any state of Me, so any instance, even an empty one, can do the conversion.
    ''' Rows keep table order, and an empty table yields an empty list. An exception from any row's
    ''' constructor propagates, so no partial list is returned.
    ''' </summary>
    Public Function ConverteDataTableToList(dt As DataTable) As List(Of ClasseORMAnexos)
        Dim l As New List(Of ClasseORMAnexos)

        For Each r As DataRow In dt.Rows
            Dim obj As New ClasseORMAnexos(r)

            l.Add(obj)
        Next

        Return l
    End Function
End Class
End Namespace
