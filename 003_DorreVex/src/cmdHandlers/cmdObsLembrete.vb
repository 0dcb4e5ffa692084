' Answers a task command by loading one general observation record by ID, converting its stored
' text into a requested format through a text-converter form, and returning the record as UTF-8
' encoded JSON. ExecutaTarefaDorreVex resets the shared status fields, splits the parameter string
' and delegates to getObsGeralByID. getObsGeralByID opens the table, converts the text, and
' releases the table and form when it finishes. Errors come back as text in the same byte array
' rather than as exceptions, so callers receive either JSON or a description.
Imports DorreVex.ServicosDoctors
Imports DoctorsOffice.Util.Orms
Imports Newtonsoft.Json
Imports DoctorsOffice
Imports DoctorsOffice.Util

Namespace cmdHandlers
''' <summary>
''' Handles DorreVex tasks; only GET_OBSGERAL_BYID is answered, any other command returns Nothing.
''' </summary>
Public Class cmdObsLembrete
    ''' <summary>
    ''' Both methods write these two fields; ExecutaTarefaDorreVex clears them at the start of every
    ''' task, so they describe only the latest call.
    ''' </summary>
    Public Shared LastEventDescription As String 'Util pra Logar o ultimo evento
    Public Shared LastEventHadError As Boolean
    Public Shared MsgParaDiario As String 'usado para passar uma msg de log de diario diferente da descricao da ultima operacao, feita apenas para o login que precisa ter 2 msg de log de diario dentro de uma mesma sessao de tratamento de tarefa
    Public Shared AnotarDiario As Boolean  'usado do mesmo modo qe o msgParaDiario
    ''' <summary>
    ''' Shared initializers run once, on first use of the class, so these paths keep the value
    ''' Principal.DiretorioSistema had at that moment.
    ''' </summary>
    Private Shared DiretorioSistema As String = Principal.DiretorioSistema
    Private Shared DiretorioDadosPublico As String = DiretorioSistema & "\DADOS"


    Public Shared Function ExecutaTarefaDorreVex(ByVal Tarefa As ClasseTarefa) As Byte()
        LastEventDescription = ""
        LastEventHadError = False
        MsgParaDiario = ""
        AnotarDiario = False

        Dim Parametros() As String
        Dim msgErroValidacao As String = ""

        Try
            Select Case Tarefa.Comando
                Case "GET_OBSGERAL_BYID"
                    ' For "12;2", id is 12 and the type is 2; a non-numeric part leaves 0 because
                    ' TryParse's result is ignored, and a string without ';' makes Parametros(1)
                    ' throw, which the catch below turns into text.
                    Parametros = Tarefa.Parametros.Split(";"c) '0=ID;1=TipoTextoRetornar
                    Dim id As Integer
                    Integer.TryParse(Parametros(0), id)
                    Dim tipoTextoRetornar As Integer
                    Integer.TryParse(Parametros(1), tipoTextoRetornar)

                    Return System.Text.Encoding.UTF8.GetBytes(getObsGeralByID(id, tipoTextoRetornar, msgErroValidacao))

            End Select
        Catch ex As Exception
            ' The caller receives the full exception text as bytes in place of JSON.
            LastEventDescription = ex.ToString
            LastEventHadError = True
            Return System.Text.Encoding.UTF8.GetBytes(ex.ToString)
        End Try
    End Function
    Private Shared Function getObsGeralByID(ByVal codObs As Integer, ByVal TipoTextoRetornar As Integer, ByRef msgRetorno As String) As String
        Dim dataAccess As New ClasseDataAccess
        Dim objTemp As Object
        Dim FmtConv As frmTxConverter = Nothing
        Dim txConvertido() As Byte = Nothing

        Try
            ' DataBasePath is shared on ClasseDataAccess and must be set before Init so the table
            ' opens from the DADOS folder.
            ClasseDataAccess.DataBasePath = DiretorioDadosPublico
            ' This failure and the catch below set msgRetorno and the shared error flags; other
            ' failures just return the error text.
            If Not dataAccess.Init(TabelasDoctors.enumTabelasDoctors.tbObsGeral, ClasseDataAccess.enumDataBaseType.RDB, Nothing) Then
                msgRetorno = AgendamentoOnline.AgOnlineErros.getErrorFullDescriptionByEnum(AgendamentoOnline.AgOnlineErros.ErrosCodigos.ErroGetCfgInstituicao)
                LastEventHadError = True
                LastEventDescription = msgRetorno
                Return msgRetorno
            End If
            Dim ObsGeral As New ClasseORMObsGeral
            ' GetById fills the ObsGeral instance passed to it rather than returning a new one.
            If dataAccess.GetById(ObsGeral, codObs) Then
                If ObsGeral IsNot Nothing Then
                    Dim msgObsGeralConverted As String = ""
                    'converte o formato para o texto pedido
                    Dim txBuffer() As Byte = System.Text.Encoding.UTF8.GetBytes(ObsGeral.Obs)
                    FmtConv = New frmTxConverter
                    With FmtConv.TxConversor
                        ' Clearing the control first means the saved output holds only this
                        ' record's Obs.
                        .Text = ""
                        .RTFSelText = ""
                        .RTFSelText = ObsGeral.Obs
                        Select Case TipoTextoRetornar
                            Case 1   'RTF
                                txConvertido = .SaveToMemory(5, True)
                            Case 2   'TXT
                                txConvertido = .SaveToMemory(1, True)
                            Case 3   'HTML
                                txConvertido = .SaveToMemory(4, True)
                            Case 4   'XML
                                txConvertido = .SaveToMemory(10, True)
                        End Select
                        ' The converted text replaces Obs on the record, so the JSON carries the
                        ' requested format instead of the stored one.
                        msgObsGeralConverted = System.Text.Encoding.UTF8.GetString(txConvertido)
                        ObsGeral.Obs = msgObsGeralConverted
                    End With
                    ' The whole ORM object is serialized, so every public property it exposes goes
                    ' to the caller.
                    Return JsonConvert.SerializeObject(ObsGeral)
                Else
                    Return AgendamentoOnline.AgOnlineErros.getErrorFullDescriptionByEnum(AgendamentoOnline.AgOnlineErros.ErrosCodigos.ErroGetCfgInstituicao)
                End If
            Else
                Return AgendamentoOnline.AgOnlineErros.getErrorFullDescriptionByEnum(AgendamentoOnline.AgOnlineErros.ErrosCodigos.ErroGetCfgInstituicao)
            End If
        Catch ex As Exception
            Dim str As String = ex.ToString
            ' The exception detail is not returned; the caller gets the same description as when
            ' Init fails.
            msgRetorno = AgendamentoOnline.AgOnlineErros.getErrorFullDescriptionByEnum(AgendamentoOnline.AgOnlineErros.ErrosCodigos.ErroGetCfgInstituicao)
            LastEventHadError = True
            LastEventDescription = msgRetorno
            Return msgRetorno
        Finally
            ' Finally runs on every path, including the early return after a failed Init, so the
            ' table and converter form are always released.
            If dataAccess IsNot Nothing Then dataAccess.CloseTable()
            If FmtConv IsNot Nothing Then
                FmtConv.Close()
                FmtConv = Nothing
            End If
        End Try
    End Function


End Class
End Namespace
