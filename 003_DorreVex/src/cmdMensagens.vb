' Writes message records into the MENSAGENS Btrieve table through one shared ClasseDataAccess,
' opening the table on demand and reporting each outcome through the two shared status fields.
Imports DoctorsOffice.Util
Imports DoctorsOffice.Util.TabelasDoctors

Public Class cmdMensagens
    Private Shared DiretorioSistema As String = Principal.DiretorioSistema

    Public Shared LastEventDescription As String
    Public Shared LastEventHadError As Boolean


    Private Shared DiretorioDadosPublico As String = DiretorioSistema & "\DADOS"

    Public Shared WithEvents dbMensagens As ClasseDataAccess

    Public Shared Function InsertMensagem(ByVal orm As DoctorsOffice.Util.Orms.ClasseORMMensagens) As Boolean
        LastEventDescription = ""
        LastEventHadError = False

        ' The table is opened on the first call or after it was closed, and a failed open closes
        ' whatever was set up.
        If dbMensagens Is Nothing OrElse Not dbMensagens.Table.IsOpen Then
            If Not AbreArquivos() Then
                FechaArquivos()
                LastEventHadError = True
                LastEventDescription = "erro;Não foi possível abrir tabela Mensagens"
                Return False

            End If
        End If

        ' A failed Insert counts as an error only when LastError is nonzero; with zero, the method
        ' still returns True.
        If Not dbMensagens.Insert(orm) Then
            LastEventDescription = dbMensagens.LastErrorDescription
            LastEventHadError = (dbMensagens.LastError <> 0)
        End If

        Return Not LastEventHadError
    End Function

    Public Shared Function AbreArquivos() As Boolean
        dbMensagens = New ClasseDataAccess

        ' DataBasePath is set through the class itself before Init, so it is in place when the
        ' table is opened.
        ClasseDataAccess.DataBasePath = DiretorioDadosPublico

        If Not dbMensagens.Init(enumTabelasDoctors.MENSAGENS, ClasseDataAccess.enumDataBaseType.BTRV, Nothing) Then Return False
        Return True
    End Function

    Public Shared Sub FechaArquivos()
        Try
            If Not dbMensagens Is Nothing Then
                dbMensagens.CloseTable()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Supplies a new ClasseORMMensagens whenever dbMensagens raises CreateNewObject.
    ''' </summary>
    Private Shared Sub dbMensagens_CreateNewObject(ByRef Obj As Object) Handles dbMensagens.CreateNewObject
        Obj = New DoctorsOffice.Util.Orms.ClasseORMMensagens
    End Sub

End Class
