' Maps rows of a message-send table onto typed records and copies records field by field.
' ObtemMembros gives the 25 column names the DataRow constructor reads, in the same order.
' ConverteDataTableToList builds one record per row through that constructor. The record has more
' properties than columns read: the last four properties are outside that list and stay at their
' defaults after either constructor. Dates and times are kept as separate strings exactly as the
' row's ToString produces them, and no parsing takes place here.
Namespace Orms
Public Class ClasseORMListaEnvioMensagens
    Inherits ClasseORMBase
    Public Property IDSeq As Integer
    Public Property Tipo As String
    Public Property Status As String
    Public Property ObsStatus As String
    Public Property DataCriou As String
    Public Property HoraCriou As String
    Public Property Usuario As String
    Public Property CodigoDono As Integer
    Public Property TipoCodDono As String
    Public Property DataEnviar As String
    Public Property HoraEnviar As String
    Public Property DataEnviou As String
    Public Property HoraEnviou As String
    Public Property QntEnvios As Short
    Public Property Urgente As String
    Public Property EnviarDiaUtil As String
    Public Property Remetente As String
    Public Property Destinatarios As String
    Public Property MotivoMensagem As Short
    Public Property MetodoEnvio As String
    Public Property Assunto As String
    Public Property Filler1Int As Integer
    Public Property Filler2Int As Integer
    Public Property Filler As String
    Public Property Mensagem As String
    ''' <summary>
    ''' This and the three properties below are not read from the DataRow and not copied by the copy
    ''' constructor. Code that needs them must set them itself.
    ''' </summary>
    Public Property CodPaciente As Integer
    Public Property CONTAMETAUSADA As String
    Public Property TEMPLATEMANUAL As String
    Public Property IDMENSAGEM As String

    ' MotivoMensagem values (2 is the online agenda's notice)
    Public Enum enumMotivosMsgSMS
        ''' <summary>
        ''' MotivoMensagem is a Short, so comparing it against this enum needs a conversion in one
        ''' direction or the other.
        ''' </summary>
        eAniversario = 1
    End Enum


    ''' <summary>
    ''' -1 returns all 25 names, and any other index returns just that name: 24 gives {"Mensagem"}.
    ''' Indexes below -1 or above 24 throw IndexOutOfRangeException.
    ''' </summary>
    Public Function ObtemMembros(Optional ByVal IdxMembro As Int32 = -1) As String()
        Dim AllMembros() As String = {"IDSeq", "Tipo", "Status", "ObsStatus", "DataCriou", "HoraCriou", "Usuario", "CodigoDono", "TipoCodDono", "DataEnviar", "HoraEnviar", "DataEnviou", "HoraEnviou", "QntEnvios", "Urgente", "EnviarDiaUtil", "Remetente", "Destinatarios", "MotivoMensagem", "MetodoEnvio", "Assunto", "Filler1Int", "Filler2Int", "Filler", "Mensagem"}
        If IdxMembro = -1 Then Return AllMembros

        Return {AllMembros(IdxMembro)}
    End Function

    Public Sub New()

    End Sub
    
    ''' <summary>
    ''' Every column named in ObtemMembros must exist in the row, or the indexer throws
    ''' ArgumentException. Integer columns must not hold DBNull, because Convert.ToInt32 then
    ''' throws, while DBNull text columns become empty strings.
    ''' </summary>
    Public Sub New(ByVal r As DataRow)
        Me.IDSeq = Convert.ToInt32(r("IDSeq"))
        Me.Tipo = r("Tipo").ToString()
        Me.Status = r("Status").ToString()
        Me.ObsStatus = r("ObsStatus").ToString()
        Me.DataCriou = r("DataCriou").ToString()
        Me.HoraCriou = r("HoraCriou").ToString()
        Me.Usuario = r("Usuario").ToString()
        Me.CodigoDono = Convert.ToInt32(r("CodigoDono"))
        Me.TipoCodDono = r("TipoCodDono").ToString()
        Me.DataEnviar = r("DataEnviar").ToString()
        Me.HoraEnviar = r("HoraEnviar").ToString()
        Me.DataEnviou = r("DataEnviou").ToString()
        Me.HoraEnviou = r("HoraEnviou").ToString()
        ' QntEnvios and MotivoMensagem are Short, so the Int32 is narrowed on assignment and
        ' throws OverflowException above 32767 or below -32768.
        Me.QntEnvios = Convert.ToInt32(r("QntEnvios"))
        Me.Urgente = r("Urgente").ToString()
        Me.EnviarDiaUtil = r("EnviarDiaUtil").ToString()
        Me.Remetente = r("Remetente").ToString()
        Me.Destinatarios = r("Destinatarios").ToString()
        Me.MotivoMensagem = Convert.ToInt32(r("MotivoMensagem"))
        Me.MetodoEnvio = r("MetodoEnvio").ToString()
        Me.Assunto = r("Assunto").ToString()
        Me.Filler1Int = Convert.ToInt32(r("Filler1Int"))
        Me.Filler2Int = Convert.ToInt32(r("Filler2Int"))
        Me.Filler = r("Filler").ToString()
        Me.Mensagem = r("Mensagem").ToString()
    End Sub

    ''' <summary>
    ''' Strings are immutable, so this field-by-field copy leaves the two records independent. A
    ''' Nothing argument throws NullReferenceException.
    ''' </summary>
    Public Sub New(ByVal obj As ClasseORMListaEnvioMensagens)
        Me.IDSeq = obj.IDSeq
        Me.Tipo = obj.Tipo
        Me.Status = obj.Status
        Me.ObsStatus = obj.ObsStatus
        Me.DataCriou = obj.DataCriou
        Me.HoraCriou = obj.HoraCriou
        Me.Usuario = obj.Usuario
        Me.CodigoDono = obj.CodigoDono
        Me.TipoCodDono = obj.TipoCodDono
        Me.DataEnviar = obj.DataEnviar
        Me.HoraEnviar = obj.HoraEnviar
        Me.DataEnviou = obj.DataEnviou
        Me.HoraEnviou = obj.HoraEnviou
        Me.QntEnvios = obj.QntEnvios
        Me.Urgente = obj.Urgente
        Me.EnviarDiaUtil = obj.EnviarDiaUtil
        Me.Remetente = obj.Remetente
        Me.Destinatarios = obj.Destinatarios
        Me.MotivoMensagem = obj.MotivoMensagem
        Me.MetodoEnvio = obj.MetodoEnvio
        Me.Assunto = obj.Assunto
        Me.Filler1Int = obj.Filler1Int
        Me.Filler2Int = obj.Filler2Int
        Me.Filler = obj.Filler
        Me.Mensagem = obj.Mensagem
    End Sub

    ''' <summary>
    ''' Uses no instance state, so calling it on a freshly constructed record works. The output
    ''' follows the table's row order, and an empty table yields an empty list.
    ''' </summary>
    Public Function ConverteDataTableToList(ByVal dt As DataTable) As List(Of ClasseORMListaEnvioMensagens)
        Dim ListTables As New List(Of ClasseORMListaEnvioMensagens)
        For Each r As DataRow In dt.Rows
            Dim t As New ClasseORMListaEnvioMensagens(r)
            ListTables.Add(t)
        Next

        Return ListTables
    End Function

End Class
End Namespace
