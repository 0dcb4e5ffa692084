Namespace Orms

    ''' <summary>
    ''' CLASSE DE RECUPERAÇÃO DE ROTINAS DE CONTROLE DE WEBHOOKS PARCEIROS
    ''' </summary>
    ''' <remarks></remarks>
    Public Class ClasseORMRoutesWHK

        Inherits ClasseORMBase
        Implements IClasseORM

        ''' <summary>
        ''' ID da mensagem a enviar para o site/url
        ''' </summary>
        ''' <remarks></remarks>
        Public Property WAMID As String
        ''' <summary>
        ''' Celular para no qual desejo enviar a mensagem parceira WhatsApp
        ''' </summary>
        ''' <remarks></remarks>
        Public Property ChatID As String

        ''' <summary>
        ''' NOME DA API AUXILIAR
        ''' </summary>
        ''' <remarks></remarks>
        Public Property NomeAPI As String
        ''' <summary>
        ''' Status 1 : Pacote Enviado / Status 2: Pacote Recebido
        ''' </summary>
        ''' <remarks></remarks>
        Public Property Status As String
        ''' <summary>
        ''' CAMPO DESTINADO A DATA DE CONTROLE DA MENSAGEM PARA O WEBHOOK.
        ''' </summary>
        ''' <remarks></remarks>
        Public Property Data As String

        ''' <summary>
        ''' CAMPO DESTINADO A HORA DA PASSAGEM DA MENSAGEM EM CONTROLE DO exec_ntfy_chatbot
        ''' </summary>
        ''' <remarks></remarks>
        Public Property Hora As String

        ''' <summary>
        ''' INFORMAÇÃO EXTRA
        ''' </summary>
        ''' <remarks></remarks>
        Public Property Extrainfo As String

        ''' <summary>
        ''' Numeric 1
        ''' </summary>
        ''' <remarks></remarks>
        Public Property FillerInt1 As Short
        ''' <summary>
        ''' Numeric 2
        ''' </summary>
        ''' <remarks></remarks>
        Public Property FillerInt2 As Integer
        ''' <summary>
        ''' FILLER
        ''' </summary>
        ''' <remarks></remarks>
        Public Property Filler As String

        ''' <summary>
        ''' Retorna o nome dos membros da classe para que possa ser realizado algum procedimento interno com o auxilio da Reflection.
        ''' </summary>
        ''' <param name="IdxMembro">Default: -1. Com valor -1, retorna a lista completa com os nomes dos membros da classe, mas um valor diferente retornara apenas o elemento com o respectivo indice passado.</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function ObtemMembros(Optional IdxMembro As Integer = -1) As String() Implements IClasseORM.ObtemMembros
            ' The order sets the index IdxMembro selects (0 to 9), and each name must match a
            ' property for reflection. Keep it in step with the properties.
            Dim listaMembros As String() = {"WAMID", "ChatID", "NomeAPI", "Status", "Data", "Hora", "Extrainfo", "FillerInt1", "FillerInt2", "Filler"}
            If IdxMembro = -1 Then
                Return listaMembros
            Else
                ' Values other than -1 that fall outside 0 to 9 throw IndexOutOfRangeException.
                ' The result is a one-name array.
                Return {listaMembros(IdxMembro)}
            End If
        End Function

        ''' <summary>
        ''' CONTRUTOR DA CLASSE PADRÃO.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' CONTRUTOR PADRAO USANDO OBJETO DA CLASSE DATAROW.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New(r As DataRow)
            ' All text columns load via ToString, so DBNull becomes "". If Data or Hora come from
            ' date or time columns, their text follows the current culture's format.
            Me.WAMID = r("WAMID").ToString()
            Me.ChatID = r("ChatID").ToString()
            Me.NomeAPI = r("NomeAPI").ToString()
            Me.Status = r("Status").ToString()
            Me.Data = r("Data").ToString()
            Me.Hora = r("Hora").ToString()
            Me.Extrainfo = r("Extrainfo").ToString()
            ' FillerInt1 and FillerInt2 must not be DBNull, since Convert.ToInt32 throws on it.
            ' FillerInt1 also throws OverflowException outside -32768 to 32767.
            Me.FillerInt1 = CShort(Convert.ToInt32(r("FillerInt1")))
            Me.FillerInt2 = Convert.ToInt32(r("FillerInt2"))
            Me.Filler = r("Filler").ToString()
        End Sub

        ''' <summary>
        ''' CONTRUTOR DA CLASSE USANDO UM OBJETO DA CLASSE.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New(obj As ClasseORMRoutesWHK)
            ' All properties are strings or value types, so the copy shares nothing mutable with
            ' obj. obj must not be Nothing.
            Me.WAMID = obj.WAMID
            Me.ChatID = obj.ChatID
            Me.NomeAPI = obj.NomeAPI
            Me.Status = obj.Status
            Me.Data = obj.Data
            Me.Hora = obj.Hora
            Me.Extrainfo = obj.Extrainfo
            Me.FillerInt1 = obj.FillerInt1
            Me.FillerInt2 = obj.FillerInt2
            Me.Filler = obj.Filler
        End Sub

        ''' <summary>
        ''' FUNÇÃO QUE RETORNA UMA LISTA GENERICA COM AS LINHAS DE UMA DATATABLE.
        ''' </summary>
        ''' <param name="dt">Datatable</param>
        ''' <returns>Lista de Objetos (Retorna uma lista de linhas da DataTable)</returns>
        ''' <remarks></remarks>
        Public Function ConverteDataTableToList(dt As DataTable) As List(Of ClasseORMRoutesWHK)

            Dim lista As New List(Of ClasseORMRoutesWHK)

            ' An empty table gives an empty list. Rows keep table order, and each must carry all
            ' ten columns, or ArgumentException is thrown.
            For Each r As DataRow In dt.Rows()
                Dim objORM As New ClasseORMRoutesWHK(r)
                lista.Add(objORM)
            Next

            Return lista

        End Function

    End Class

End Namespace
