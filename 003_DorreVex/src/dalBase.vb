Imports PribeVio
Imports System.Reflection

''' <summary>
''' Base for data-access classes on a Btrv connection. It keeps the command and its connection, and
''' it records the outcome of the last query in StatusCod, StatusMsg and RowsAffected. It also
''' builds INSERT, UPDATE and DELETE text by reflection.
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
    ''' Rejects a missing command or one without a connection, so conn and cmd are always set
    ''' together here.
    ''' </summary>
    Public Sub New(command As BtrvCommand)
        If command Is Nothing Then
            Throw New ArgumentException("Argumento BtrvCommand não pode ser null!")
        End If

        If command.Connection Is Nothing Then
            Throw New ArgumentException("Propriedade Connection do objeto BtrvCommand não pode ser null!")
        Else
            conn = command.Connection
            cmd = command
        End If
    End Sub


    ''' <summary>
    ''' Runs the query on the connection of the cmd argument, which hides the cmd property. A
    ''' missing command or connection returns Nothing and leaves the status fields untouched.
    ''' </summary>
    Protected Function dbExecutaSQLRetornaDataTable(strSQL As String, cmd As BtrvCommand) As DataTable
        If cmd Is Nothing OrElse cmd.Connection Is Nothing Then
            Return Nothing
        End If

        Me.RowsAffected = 0
        Me.StatusCod = 0
        Me.StatusMsg = ""
        Try
            Dim dt As New DataTable
            Dim conn As BtrvConnection
            Dim da As BtrvDataAdapter

            conn = cmd.Connection
            da = New BtrvDataAdapter(strSQL, conn)
            ' Fill returns the number of rows added, so an empty result gives 0 and an empty
            ' DataTable.
            Me.RowsAffected = da.Fill(dt)
            Me.StatusCod = 0
            Me.StatusMsg = ""
            Return dt
        Catch ex As Exception
            Me.StatusCod = 1
            Me.StatusMsg = ex.Message
            ' Sets StatusCod to 1 and stores the message, then rethrows as a plain Exception
            ' carrying only that message, without the original type or stack.
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Writes values in the order GetProperties returns them, and the statement names no columns,
    ''' so that order must match the table's columns. Strings are quoted with single quotes doubled,
    ''' other values become quoted text, and Nothing becomes '' for strings or 0 otherwise. Example:
    ''' Nome "O'Neil" and Idade 30 give VALUES ('O''Neil','30').
    ''' </summary>
    Protected Function getSQLInsert(o As Object, Tabela As String) As String
        Dim x As Integer
        Dim xName As New System.Text.StringBuilder
        Dim xValues As New System.Text.StringBuilder
        Dim xValue As Object

        Dim t As Type = o.GetType()
        Dim p() As PropertyInfo = t.GetProperties()

        For x = 0 To p.Length - 1
            Try
                xName.Append(p(x).Name)
                Try
                    xValue = p(x).GetValue(o, Nothing)
                Catch
                    xValue = Nothing
                End Try

                If Not xValue Is Nothing Then
                    If p(x).PropertyType Is Type.GetType("System.String") Then
                        xValues.Append("'" & xValue.ToString.Replace("'", "''") & "'")
                    Else
                        xValues.Append("'" & xValue.ToString() & "'")
                    End If
                Else
                    If p(x).PropertyType Is Type.GetType("System.String") Then
                        xValues.Append("''")
                    Else
                        xValues.Append("0")
                    End If
                End If

                ' Adds a separator after every value except the last.
                If x < p.Length - 1 Then
                    xName.Append(",")
                    xValues.Append(",")
                End If
            Catch
                ' ignora campos não compatíveis ou campos sem get
            End Try
        Next

        Return "INSERT INTO " + Tabela + " VALUES (" + xValues.ToString + ")"
    End Function

    ''' <summary>
    ''' Applies the same value rules as getSQLInsert, written as Name=value pairs. Chave and
    ''' ValorChave are appended verbatim, so a text key must arrive already quoted.
    ''' </summary>
    Protected Function getSQLUpdate(o As Object, Tabela As String, Chave As String, ValorChave As String) As String
        Dim x As Integer
        Dim xIN As New System.Text.StringBuilder
        Dim xValueTest As Object

        Dim t As Type = o.GetType()
        Dim p() As PropertyInfo = t.GetProperties()

        For x = 0 To p.Length - 1
            Try
                xValueTest = p(x).GetValue(o, Nothing)
                If p(x).PropertyType Is Type.GetType("System.String") Then
                    If Not xValueTest Is Nothing Then
                        xIN.Append(p(x).Name & "='" & p(x).GetValue(o, Nothing).ToString.Replace("'", "''") & "'")
                    Else
                        xIN.Append(p(x).Name & "=''")
                    End If
                Else
                    If Not xValueTest Is Nothing Then
                        xIN.Append(p(x).Name & "='" & p(x).GetValue(o, Nothing).ToString() & "'")
                    Else
                        xIN.Append(p(x).Name & "=0")
                    End If
                End If
                If x < p.Length - 1 Then
                    xIN.Append(",")
                End If
            Catch ex As Exception
                ' A property that cannot be read is printed to the debug output and left out of
                ' the SET list.
                Debug.Print(ex.Message)
            End Try
        Next

        Return "UPDATE " + Tabela + " SET " + xIN.ToString + " WHERE " + Chave + "=" + ValorChave
    End Function
    ''' <summary>
    ''' Example: ("T", "Cod", "5") returns "DELETE FROM T WHERE Cod=5".
    ''' </summary>
    Protected Function getSQLDelete(Tabela As String, Chave As String, ValorChave As String) As String
        Return "DELETE FROM " + Tabela + " WHERE " + Chave + "=" + ValorChave
    End Function

End Class
