' Reads whole tables through one shared Btrieve connection into DataTables, and can serialize a
' query result into a pipe-delimited block of UTF-8 text. ExecutaSQLMemoryTable first writes a
' header line of name,type,size entries, using ObtemNomeTipoColuna to name each type. It then
' writes one line per row, after PreparaValores has escaped line breaks and pipes inside string
' values. The connection is taken from Principal.Cn when the class is first used, and every call
' shares it.
Namespace CALROLIA.DAL
''' <summary>
''' CLASSE PARA MANIPULAR MEMORY TABLES.
''' </summary>
Public Class dalMemoryTables

    ''' <summary>
    ''' Set once when the type initializes, so if Principal.Cn is later replaced, this field keeps
    ''' the earlier connection.
    ''' </summary>
    Public Shared conexao As Global.PribeVio.BtrvConnection = Principal.Cn

#Region " Medico"
    Public Shared Function getTodosMedicos() As DataTable

        Dim SQL As String = "select * from MEDICO"

        Return getDataTableBySQL(SQL)

    End Function
#End Region

#Region " Usuario "
    Public Shared Function getTodosUsuarios() As DataTable

        Dim SQL As String = "select * from USUARIO"

        Return getDataTableBySQL(SQL)

    End Function
#End Region

    ''' <summary>
    ''' Fills a new DataTable through an adapter on the shared connection. An error is rethrown as a
    ''' plain Exception with its message only, so a returned empty table means the query matched no
    ''' rows.
    ''' </summary>
    Public Shared Function getDataTableBySQL(ByVal sql As String) As DataTable
        Dim dt As New DataTable
        Try
            Dim da As New Global.PribeVio.BtrvDataAdapter(sql, conexao)
            da.Fill(dt)
        Catch ex As Exception
            Debug.Print(ex.Message)
            Throw New Exception(ex.Message)
        End Try
        Return dt
    End Function

    Private Shared Function ExecutaSQLMemoryTable(ByVal sql As String) As Byte()
        Dim cmd As New Global.PribeVio.BtrvCommand(sql, conexao)

        Dim dr As Global.PribeVio.BtrvDataReader
        Dim sb As New System.Text.StringBuilder
        Dim fieldType As String
        Dim i As Integer
        Dim n As Integer
        Dim Vet() As Object
        Dim Negado As Boolean = True
        Dim ErroNaExecucao As Boolean = False

        ' This is a shared setting; it stays on after the method returns and also affects other
        ' readers of the same library.
        Global.PribeVio.BtrvTable.DatesAsDateType = True

        Try

            'Executa o Comando
            dr = cmd.ExecuteReader

            'Armazena os dados
            ReDim Vet(dr.FieldCount - 1)

            Try

                'Cria Cabecalho - Nome, tipo e tamanho das colunas.

                For i = 0 To dr.FieldCount - 1

                    sb.Append(dr.GetName(i)) 'Nome
                    sb.Append(",")

                    fieldType = ObtemNomeTipoColuna(dr, i) 'Tipo
                    sb.Append(fieldType)

                    sb.Append(",")

                    ' The size entry is the field size for String (0 if negative), 1 for Memo and
                    ' 0 for every other type. For example, a 40-character NOME column and an
                    ' Integer ID column give "NOME,String,40|ID,Integer,0" before the line feed.
                    If fieldType = "String" Then 'Tamanho
                        If dr.GetFieldSize(i) >= 0 Then
                            sb.Append(dr.GetFieldSize(i).ToString)
                        Else
                            sb.Append("0")
                        End If
                    ElseIf fieldType = "Memo" Then
                        sb.Append("1")
                    Else
                        sb.Append("0")
                    End If

                    If i <> dr.FieldCount - 1 Then sb.Append("|")
                Next

                'Quebra de linha. 
                sb.Append(Chr(10))

                'Cria as linhas
                While dr.Read

                    'retorna valores de todas as colunas em um array
                    dr.GetValues(Vet)

                    'trata valores.
                    PreparaValores(Vet)

                    'gera linha da memory table
                    For n = 0 To Vet.Length - 1

                        ' A DBNull value prints as an empty string, so a null column becomes an
                        ' empty field between its pipes.
                        sb.Append(Vet(n).ToString) 'Valor Coluna

                        If n <> Vet.Length - 1 Then
                            sb.Append("|")
                        End If

                    Next

                    'Usado para quebrar linhas.
                    sb.Append(Chr(10))

                End While

            Catch ex As Exception

                ErroNaExecucao = True

                Throw New Exception(ex.Message)

            Finally

                ' Closes the reader even when reading fails; the outer Finally then disposes the
                ' command.
                If dr IsNot Nothing Then dr.Close()

            End Try

        Catch ex As Exception
            ErroNaExecucao = True

            Throw New Exception(ex.Message)
        Finally
            cmd.Dispose()
        End Try

        If ErroNaExecucao = False Then
            Return System.Text.Encoding.UTF8.GetBytes(sb.ToString)
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Maps the .NET field type to the header type name. Strings longer than 256 become Memo and a
    ''' size of exactly 256 stays String; unlisted types such as Decimal fall back to String.
    ''' </summary>
    Private Shared Function ObtemNomeTipoColuna(ByVal dr As Global.PribeVio.BtrvDataReader, ByVal i As Integer) As String

        Select Case dr.GetFieldType(i).ToString
            Case "System.String"
                'memo
                If dr.GetFieldSize(i) > 256 Then
                    Return "Memo"
                    'string
                Else
                    Return "String"
                End If

            Case "System.Int32"
                Return "Integer"

            Case "System.Int16"
                Return "SmallInt"

            Case "System.Single"
                Return "Float"

            Case "System.Double"
                Return "Double"

            Case "System.Boolean"
                Return "Boolean"

            Case "System.Byte"
                Return "Byte"

            Case "System.DateTime", "System.Date"
                Return "Date"
            Case Else
                'Padrao
                Return "String"
        End Select

    End Function

    ''' <summary>
    ''' Changes the caller's array in place. LF is replaced before CR, so "A|B" followed by CR and
    ''' LF becomes "A&lt;PI&gt;B&lt;CR&gt;&lt;LF&gt;". The tokens contain no pipe and no line break,
    ''' so each row stays on one line and each value stays in its column; Chr(0) and Chr(1) are
    ''' removed.
    ''' </summary>
    Private Shared Sub PreparaValores(ByVal Vet() As Object)
        For n As Integer = 0 To Vet.GetUpperBound(0)
            'Tipo string existe a possibilidade de quebra de linha.
            If TypeOf (Vet(n)) Is String Then
                Vet(n) = CStr(Vet(n)).Replace(Chr(10), "<LF>")
                Vet(n) = CStr(Vet(n)).Replace(Chr(13), "<CR>")
                Vet(n) = CStr(Vet(n)).Replace("|", "<PI>")
                Vet(n) = CStr(Vet(n)).Replace(Chr(0), "")
                Vet(n) = CStr(Vet(n)).Replace(Chr(1), "")
            End If
        Next
    End Sub

End Class
End Namespace
