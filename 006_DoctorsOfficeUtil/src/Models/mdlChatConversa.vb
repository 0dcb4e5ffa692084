' Holds the summary of one chat conversation, either built empty or filled from a DataRow whose
' column names match the properties. The DataRow constructor converts IDs and counters with
' Convert.ToInt32, trims every text column and converts CONVERSANOVA with Convert.ToBoolean.
Namespace Models
    Public Class mdlChatConversa
        Public Property IDCHATCONVERSA As Integer
        Public Property IDULTIMAMENSAGEM As Integer
        Public Property CODIMAGEMCONVERSA As Integer
        Public Property STATUSCONVERSA As String
        Public Property CODUSRADMCONVERSA As Integer
        Public Property TIPOCONVERSA As String
        Public Property NOMEGRUPO As String
        Public Property DTULTIMAMENSAGEM As String
        Public Property HORAULTIMAMENSAGEM As String
        Public Property QNTMENSAGENS As Integer
        Public Property STATUSULTIMAMENSAGEM As String
        ''' <summary>
        ''' Declared Long, but the DataRow constructor fills it through Convert.ToInt32, so loaded
        ''' values stay within Int32 range.
        ''' </summary>
        Public Property QNTMSGSNLIDAS As Long
        Public Property CONVERSANOVA As Boolean
        Public Property USUARIOSPARTICIPANTES As String
        Public Sub New()

        End Sub
        ''' <summary>
        ''' Every listed column must exist in the row. ToString on DBNull yields an empty string, so
        ''' null text columns load as empty, but Convert.ToInt32 or Convert.ToBoolean on DBNull
        ''' throws.
        ''' </summary>
        Public Sub New(ByVal r As DataRow)
            IDCHATCONVERSA = Convert.ToInt32(r.Item("IDCHATCONVERSA"))
            IDULTIMAMENSAGEM = Convert.ToInt32(r.Item("IDULTIMAMENSAGEM"))
            CODIMAGEMCONVERSA = Convert.ToInt32(r.Item("CODIMAGEMCONVERSA"))
            STATUSCONVERSA = r.Item("STATUSCONVERSA").ToString.Trim
            CODUSRADMCONVERSA = Convert.ToInt32(r.Item("CODUSRADMCONVERSA"))
            TIPOCONVERSA = r.Item("TIPOCONVERSA").ToString.Trim
            NOMEGRUPO = r.Item("NOMEGRUPO").ToString.Trim
            DTULTIMAMENSAGEM = r.Item("DTULTIMAMENSAGEM").ToString.Trim
            HORAULTIMAMENSAGEM = r.Item("HORAULTIMAMENSAGEM").ToString.Trim
            QNTMENSAGENS = Convert.ToInt32(r.Item("QNTMENSAGENS"))
            STATUSULTIMAMENSAGEM = r.Item("STATUSULTIMAMENSAGEM").ToString.Trim
            ' DataRow lookup by name falls back to case-insensitive matching, so this mixed-case
            ' name still finds the column.
            QNTMSGSNLIDAS = Convert.ToInt32(r.Item("QntMsgsNLidas"))
            CONVERSANOVA = Convert.ToBoolean(r.Item("CONVERSANOVA"))
            USUARIOSPARTICIPANTES = r.Item("USUARIOSPARTICIPANTES").ToString.Trim
        End Sub
    End Class
End Namespace
