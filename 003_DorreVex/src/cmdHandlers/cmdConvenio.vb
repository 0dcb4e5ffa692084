' Answers insurer (convenio) tasks by returning JSON as UTF-8 bytes. ExecutaTarefaDorreVex splits
' the task parameters on semicolons into shared state and dispatches on the command name to the
' query methods. Those methods use one BtrvCommand and one dalConvenio, built from Principal.Cn
' when the type initializes.
Imports System.Collections.Generic
Imports DorreVex.ServicosDoctors
Imports DorreVex.CALROLIA.DAL
Imports DorreVex.CALROLIA.Model
Imports DoctorsOffice.Util
Imports PribeVio

Namespace cmdHandlers
    Public Class cmdConvenio

        Private Shared conexao As BtrvConnection = Principal.Cn
        Private Shared cmd As BtrvCommand = New BtrvCommand("", conexao)
        Private Shared daoConvenio As dalConvenio = New dalConvenio(cmd)
        Private Shared vetComandos As String()
        Public Shared LastEventDescription As String
        Public Shared LastEventHadError As Boolean
        Private Shared vetParametros As String()


        ''' <summary>
        ''' GET_ALL returns every convenio row, and GET_CONVS_AGONLINE returns those shown online.
        ''' An exception becomes the text Erro: plus the message, returned as bytes with
        ''' LastEventHadError set.
        ''' </summary>
        Public Shared Function ExecutaTarefaDorreVex(Tarefa As ClasseTarefa) As Byte()
            LastEventDescription = String.Empty
            LastEventHadError = False
            ' For example, Parametros "X;Y" gives vetParametros(0) = "X", which GET_CONVS_AGONLINE
            ' passes on.
            vetParametros = Tarefa.Parametros.Split(";"c)
            Try
                Select Case Tarefa.Comando
                    Case "GET_ALL"
                        Dim Retorno As String = ObtemTodosConvenios()
                        If Retorno <> "" Then
                            Return System.Text.Encoding.UTF8.GetBytes(Retorno)
                        End If
                    Case "GET_CONVS_AGONLINE"
                        Return System.Text.Encoding.UTF8.GetBytes(GetConveniosAgendaOnline(vetParametros(0)))
                End Select
            Catch ex As Exception
                LastEventDescription = "Erro: " & ex.Message
                LastEventHadError = True
                Return System.Text.Encoding.UTF8.GetBytes(LastEventDescription)
            End Try
        End Function


        ''' <summary>
        ''' Serializes the whole convenio table with Newtonsoft; errors are recorded in the shared
        ''' status fields instead of being thrown.
        ''' </summary>
        Public Shared Function ObtemTodosConvenios() As String
            Try
                Dim ListaConv As List(Of mdlConvenio) = New List(Of mdlConvenio)

                ListaConv = daoConvenio.dbSelectToList("select * from convenio")
                If ListaConv.Count > 0 Then
                    Return Newtonsoft.Json.JsonConvert.SerializeObject(ListaConv)
                End If


            Catch ex As Exception
                LastEventDescription = "Erro: " & ex.Message
                LastEventHadError = True
            End Try
        End Function

        Public Shared Function GetConveniosAgendaOnline(NS As String) As String
            Dim consRet As String

            Dim res As List(Of mdlConvenio) = New List(Of mdlConvenio)
            ' The insurers the online agendas offer, chosen as their list in cmdAgendaMedica: status N, shown online
            res = daoConvenio.dbSelectToList("select * from convenio where STATUSCONVENIO = 'N' AND MOSTRARAGENDAMENTOONLINE='S'")
            ' An empty result still serializes, as [].
            consRet = Newtonsoft.Json.JsonConvert.SerializeObject(res)
            Return consRet
        End Function
    End Class
End Namespace
