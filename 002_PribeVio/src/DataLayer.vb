Imports System.Text

''' <summary>
''' Shared persistence helpers that turn dbEntidade objects into INSERT and UPDATE text, and read
''' query rows back into typed objects, all over the shared Connection.
''' </summary>
Public Class DataLayer
    Public Shared Connection As IDbConnection
    Public Shared ConnectionString As String
    Public Shared DataBaseType As String = "Btrieve"
    ''' <summary>
    ''' Column names are the property names, not dbAttribute field names. The value list is built in
    ''' the same loop, so both lists keep the same order: Id=3 and Nome "Ana" on table T give INSERT
    ''' INTO T (Id,Nome) VALUES (3,'Ana').
    ''' </summary>
    Public Shared Sub Insert(ByVal o As dbEntidade, Optional ByVal Tabela As String = "")
        Dim NomeCampos As New StringBuilder
        Dim ValoresCampos As New StringBuilder
        ' Modo stays Interno while properties are read and the command runs, and returns to
        ' Apresentação only after ExecuteNonQuery completes.
        o.Modo = dbEntidade.Modos.Interno
        Dim Props() As Reflection.PropertyInfo = o.GetType.GetProperties.Where(Function(p) Not p.IsDefined(GetType(dbRelation), False)).ToArray
        With NomeCampos
            For I As Integer = 0 To Props.Length - 1
                .Append(Props(I).Name)
                ValoresCampos.Append(ValorSQL(Props(I), o))
                If I < Props.Length - 1 Then
                    .Append(",")
                    ValoresCampos.Append(",")
                End If
            Next
        End With
        Dim cm As IDbCommand = GenericDataAccess.GetCommand("INSERT INTO " & Tabela & " (" + NomeCampos.ToString + ") VALUES (" & ValoresCampos.ToString & ")", Connection)
        cm.ExecuteNonQuery()
        o.Modo = dbEntidade.Modos.Apresentação
    End Sub
    Public Shared Sub Update(ByVal o As dbEntidade, Optional ByVal Tabela As String = "")
        Dim Atr As New StringBuilder
        Dim sKey As String = ""
        Dim vKey As String = ""
        o.Modo = dbEntidade.Modos.Interno
        Dim Props() As Reflection.PropertyInfo = o.GetType.GetProperties.Where(Function(p) Not p.IsDefined(GetType(dbRelation), False)).ToArray
        For I As Integer = 0 To Props.Length - 1
            Dim ats() As Object = Props(I).GetCustomAttributes(False)
            For Each att As Object In ats
                ' Every property, the key included, goes into SET. If several properties are
                ' marked Key, the last one found supplies the WHERE column and value.
                If TypeOf att Is dbAttribute AndAlso CType(att, dbAttribute).Key Then
                    sKey = Props(I).Name
                    vKey = ValorSQL(Props(I), o)
                End If
            Next
            Atr.Append(Props(I).Name & "=" & ValorSQL(Props(I), o))
            If I < Props.Length - 1 Then
                Atr.Append(",")
            End If
        Next
        Dim cm As IDbCommand = GenericDataAccess.GetCommand("UPDATE " & Tabela & " SET " & Atr.ToString & " WHERE " & sKey & "=" & vKey, Connection)
        cm.ExecuteNonQuery()
        o.Modo = dbEntidade.Modos.Apresentação
    End Sub
    ''' <summary>
    ''' Strings are quoted with embedded apostrophes doubled, so O'Neil becomes 'O''Neil'. 5 March
    ''' 2020 becomes '05/03/2020', and Date.MinValue becomes ''. A Double 1.5 is quoted as its
    ''' current-culture text, which is '1,5' under a comma-decimal culture. Integers and other types
    ''' go in unquoted.
    ''' </summary>
    Private Shared Function ValorSQL(ByVal Prop As Reflection.PropertyInfo, ByVal o As Object) As String
        Dim Bruto As Object = Prop.GetValue(o, Nothing)
        Dim Valor As String = Convert.ToString(Bruto)
        If Prop.PropertyType Is Type.GetType("System.String") Then
            Return "'" & Valor.Replace("'", "''") & "'"
        End If
        ' BtrvQuery reads a date as dd/mm/yyyy (blank for none) and a number in the current culture.
        If TypeOf Bruto Is Date Then
            If CDate(Bruto) = Date.MinValue Then Return "''"
            Return "'" & CDate(Bruto).ToString("dd/MM/yyyy", Globalization.CultureInfo.InvariantCulture) & "'"
        End If
        If TypeOf Bruto Is Single OrElse TypeOf Bruto Is Double OrElse TypeOf Bruto Is Decimal Then
            Return "'" & Valor & "'"
        End If
        Return Valor
    End Function
    Public Shared Function ExecuteQuery(ByVal Filtro As String, ByVal Tabela As String, ByVal Tipo As Type) As dbCollection
        Dim obj As Object, I As Integer
        If Connection.State = ConnectionState.Closed Then Connection.Open()
        Dim cm As IDbCommand
        If Filtro <> "" Then
            cm = GenericDataAccess.GetCommand("SELECT * FROM " & Tabela & " WHERE " & Filtro, Connection)
        Else
            cm = GenericDataAccess.GetCommand("SELECT * FROM " & Tabela, Connection)
        End If

        ' CloseConnection makes dr.Close also close the shared Connection, which the next call
        ' reopens before querying.
        Dim dr As IDataReader = cm.ExecuteReader(CommandBehavior.SingleResult Or CommandBehavior.CloseConnection)
        Dim Props() As Reflection.PropertyInfo
        Dim Colecao As New dbCollection(Tipo)
        While dr.Read
            obj = Activator.CreateInstance(Tipo)
            ' Modo is reached late-bound on an Object, so Tipo must be a dbEntidade type with a
            ' parameterless constructor.
            obj.Modo = dbEntidade.Modos.Interno
            Props = obj.GetType.GetProperties
            For I = 0 To Props.Length - 1
                Try
                    ' Each property is filled from the column of the same name. Relation
                    ' properties are not filtered out here. Any property whose column is missing
                    ' or whose value cannot be assigned keeps its default, because the error is
                    ' swallowed.
                    Props(I).SetValue(obj, dr(Props(I).Name), Nothing)
                Catch

                End Try
            Next
            obj.Modo = dbEntidade.Modos.Apresentação
            Colecao.Add(obj)
        End While
        dr.Close()
        Return Colecao
    End Function
End Class
