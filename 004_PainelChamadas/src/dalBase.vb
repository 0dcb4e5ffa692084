Imports PribeVio
''' <summary>
''' Base for table access. It holds a command and its connection and builds INSERT, UPDATE and
''' DELETE text by reflection over an object's public properties.
''' </summary>
Public MustInherit Class dalBase

    Protected Property NomeArquivoBtrieve As String
    Protected Property NomeTabelaDoctors As String

    Public Property StatusMsg As String
    Public Property StatusCod As Integer

    Public Property RowsAffected As Integer
    Protected Property conn As BtrvConnection
    Protected Property cmd As BtrvCommand

    ''' <summary>
    ''' Both the command and its Connection must be set. conn is taken from the command, so the two
    ''' refer to the same connection.
    ''' </summary>
    Public Sub New(command As BtrvCommand)
        If command Is Nothing Then
            Throw New ArgumentException("Argumento BtrvCommand não pode ser null!")
        End If

        If command.Connection Is Nothing Then
            Throw New ArgumentException("Propriedade Connection do objeto BtrvCommand não pode ser null!")
        End If
        conn = command.Connection
        Me.cmd = command
    End Sub

    Protected Function dbExecutaSQLRetornaDataTable(strSQL As String,
                                                    cmd As BtrvCommand
                                                   ) As DataTable

        ' With no usable command it returns Nothing, leaving RowsAffected and the status fields
        ' from the previous call.
        If cmd Is Nothing OrElse cmd.Connection Is Nothing Then
            Return Nothing
        End If

        RowsAffected = 0
        StatusCod = 0
        StatusMsg = ""

        Try
            Dim dt As New DataTable
            Dim conec As BtrvConnection = cmd.Connection
            Dim dtp As New BtrvDataAdapter(strSQL, conec)

            RowsAffected = dtp.Fill(dt)
            StatusCod = 0
            StatusMsg = ""

            Return dt
        Catch ex As Exception
            ' StatusCod and StatusMsg are set before the rethrow, so a caller that catches the
            ' exception can still read them.
            StatusCod = 1
            StatusMsg = ex.Message
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' No column list is emitted, so GetProperties order must match the table's column order.
    ''' Strings are quoted with ' doubled; Nothing becomes '' for strings and 0 otherwise. For
    ''' example, a'b and Nothing give VALUES ('a''b',0).
    ''' </summary>
    Protected Function getSQLInsert(ByVal o As Object, ByVal Tabela As String) As String
        Dim strSQL, strSQLParams As New System.Text.StringBuilder()
        Dim i As Integer
        'O tipo que queremos analisar
        Dim type As Type = o.GetType()
        Dim props As System.Reflection.PropertyInfo() = type.GetProperties()
        Dim val As Object

        For i = 0 To props.Length - 1
            Try
                strSQL.Append(props(i).Name)

                val = props(i).GetValue(o, Nothing)

                If Not val Is Nothing Then
                    If props(i).PropertyType Is Type.GetType("System.String") Then
                        strSQLParams.Append("'" & val.ToString.Replace("'", "''") & "'")
                    Else
                        strSQLParams.Append(Convert.ToString(val, System.Globalization.CultureInfo.InvariantCulture))
                    End If
                Else
                    If props(i).PropertyType Is Type.GetType("System.String") Then
                        strSQLParams.Append("''")
                    Else
                        strSQLParams.Append("0")
                    End If

                End If

                If i < props.Length - 1 Then
                    strSQL.Append(",")
                    strSQLParams.Append(",")
                End If
            Catch
            End Try
        Next
        Return "INSERT INTO " & Tabela & " VALUES (" & strSQLParams.ToString & ")"
    End Function

    ''' <summary>
    ''' Builds Name='value' for strings and Name=value for other types, joined by commas in
    ''' GetProperties order.
    ''' </summary>
    Protected Function getSQLUpdate(ByVal o As Object, ByVal Tabela As String, ByVal Chave As String, ByVal ValorChave As String) As String

        Dim strSQL As New System.Text.StringBuilder()
        Dim i As Integer
        'O tipo que queremos analisar
        Dim type As Type = o.GetType()
        Dim props As System.Reflection.PropertyInfo() = type.GetProperties()
        Dim val As Object

        For i = 0 To props.Length - 1
            Try
                val = props(i).GetValue(o, Nothing)

                If props(i).PropertyType Is Type.GetType("System.String") Then

                    If Not val Is Nothing Then
                        strSQL.Append(props(i).Name & "='" & props(i).GetValue(o, Nothing).ToString.Replace("'", "''") & "'")
                    Else
                        strSQL.Append(props(i).Name & "=''")
                    End If

                Else
                    If Not val Is Nothing Then
                        strSQL.Append(props(i).Name & "=" & Convert.ToString(val, System.Globalization.CultureInfo.InvariantCulture))
                    Else
                        strSQL.Append(props(i).Name & "=0")
                    End If

                End If

                If i < props.Length - 1 Then
                    strSQL.Append(",")
                End If
            Catch ex As Exception
                Debug.Print(ex.Message)
            End Try
        Next
        'o ValorChave já fica esperar-se q esteja entre aspas pois é tratado dependendo da tabela
        Return "UPDATE " & Tabela & " SET " & strSQL.ToString & " WHERE " & Chave & "=" & ValorChave
    End Function


    ''' <summary>
    ''' ValorChave is appended as given, as in getSQLUpdate.
    ''' </summary>
    Protected Function getSQLDelete(ByVal Tabela As String, ByVal Chave As String, ByVal ValorChave As String) As String
        Return "DELETE FROM " & Tabela & " WHERE " & Chave & "=" & ValorChave
    End Function

End Class
