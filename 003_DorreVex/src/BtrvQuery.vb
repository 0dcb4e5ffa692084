' Runs a small SQL dialect over record tables reached through IBtrvTable objects. It handles
' SELECT with TOP, JOIN, WHERE and ORDER BY or GROUP BY, as well as INSERT, UPDATE and DELETE.
' ExecuteSQL uppercases the text outside quotes, and ParseSQL sends it to a Parse* function that
' fills ListFields, ListTables, Join, Where and the Update/Insert/Delete strings. Execute then
' binds tables, prepares joins, fields and assignments, compiles the WHERE text into VetCriterios,
' may narrow the main table's key range and sets TipoSQL. Rows are pulled one at a time through
' GetNextRow, which uses NextRow and RowIsValid to move and filter. The Solver in EvalWhere asks
' EvalWhere_Variable for function results and current field values.
Imports System.Text

Public Class BtrvQuery : Implements IDisposable

    ''' <summary>
    ''' One compiled WHERE comparison, Exp1 Op Exp2. Its flags tell AvaliaExpressaoLogica whether
    ''' each side is a field read by table and field index, a key or a constant. BooleanOp is the
    ''' connector to the next criterion, not the previous one. ListaValores holds the values of an
    ''' IN list, each stored as both key and value.
    ''' </summary>
    Private Structure TCriterios
        Public Exp1 As String
        Public Exp1FieldIndex, Exp1TableIndex As Integer
        Public IsFieldExp1, IsKeyExp1, IsCompositeKeyExp1, IsConstantExp1 As Boolean
        Public Op As Operadores
        Public OpStr As String
        Public Exp2 As String
        Public Exp2FieldIndex, Exp2TableIndex As Integer
        Public IsFieldExp2, IsKeyExp2, IsConstantExp2, IsSubQueryExp2 As Boolean
        Public BooleanOp As OpBooleanos
        Public ListaValores As SortedList(Of String, String)
    End Structure
    ''' <summary>
    ''' One JOIN condition as resolved by PreparaJoin. The Exp1 side must be a single-field key of
    ''' its table, and ExecutaJoin seeks it with the main row's value at Exp2FieldIndex. The Exp2
    ''' key fields are filled only when that side also happens to be a key.
    ''' </summary>
    Private Structure TJoin
        Public Exp1FieldIndex, Exp1TableIndex, Exp1KeyIndex As Integer
        Public IsKeyExp1 As Boolean
        Public Exp2FieldIndex, Exp2TableIndex, Exp2KeyIndex As Integer
        Public IsKeyExp2 As Boolean
    End Structure
    ''' <summary>
    ''' One assignment for UPDATE or INSERT: the target field by table and field index, plus the
    ''' value text Exp. Exp is written as it stands when ExpressaoConstante is set, and otherwise
    ''' evaluated by the Solver for each record. FieldName matters only to PreparaInsert, where
    ''' Nothing means the value is placed by position.
    ''' </summary>
    Private Structure TUpdate
        Public FieldIndex, TableIndex As Integer
        Public FieldName, Exp As String
        Public ExpressaoConstante As Boolean
    End Structure
    Private Enum Operadores
        opIgual
        opMenor
        opMenorIgual
        opMaior
        opMaiorIgual
        opDiferente
        opLike
        opIn
    End Enum
    Private Enum OpBooleanos
        opAnd
        opOr
    End Enum

    ''' <summary>
    ''' Chosen at the end of Execute. GetNextRow dispatches on it to the routine that produces each
    ''' row or performs each change.
    ''' </summary>
    Private Enum eTipoSQL
        eSelectSimples
        eSelectJoin
        eSelectFuncaoAgregada
        eInsert
        eUpdate
        eDelete
    End Enum

    ''' <summary>
    ''' Aggregate names recognized by PreparaSelect. Once any select item is one of these, every
    ''' item must be one of them.
    ''' </summary>
    Private FA() As String = {"COUNT", "MAX", "MIN", "AVG", "SUM"}
    ''' <summary>
    ''' SQL holds the uppercased statement, and the Parse* functions consume it token by token
    ''' through ByRef calls. ExecuteSQL compares SQLProcessada with SQL to decide whether to reset
    ''' state and parse again.
    ''' </summary>
    Private SQL, SQLProcessada As String

    ''' <summary>
    ''' Select items in order; a row's values are written at these positions. PreparaSelect replaces
    ''' the whole collection when it expands a '*'.
    ''' </summary>
    Friend ListFields As New SQLFieldCollection
    ''' <summary>
    ''' Table names in FROM and JOIN order; index 0 is the main table that every statement scans.
    ''' ParseSELECT stores an alias as 'ALIAS=TABLE', and Execute rewrites that entry to the alias
    ''' name.
    ''' </summary>
    Friend ListTables As New List(Of String)
    ''' <summary>
    ''' Maps an alias to its real table name. It is consulted when the prefix of a qualified name is
    ''' not itself a table in Tables.
    ''' </summary>
    Private ListAliasTables As New SortedList(Of String, String)
    ''' <summary>
    ''' WHERE text rebuilt by ParseWHERE, with BETWEEN already expanded; an empty string means no
    ''' filter.
    ''' </summary>
    Private Where As String
    ''' <summary>
    ''' One entry per JOIN clause, stored as 'kind words|table|left|right'. PreparaJoin splits each
    ''' entry on '|'.
    ''' </summary>
    Private Join As New List(Of String)()
    Private OrderBy, GroupBy As ArrayList
    ''' <summary>
    ''' Table objects by name. AddTable, AddField, AddMemoryTable and Execute put tables here.
    ''' Criteria, joins and fields refer to a table by its position in this collection, which Find
    ''' returns.
    ''' </summary>
    Public Tables As New SQLTableCollection

    ''' <summary>
    ''' Path and definition for each uppercase table name. Execute asks GetTableDef about names it
    ''' lacks and caches the answer here, so the event fires once per name.
    ''' </summary>
    Private TableInfo As ListaBtrieveTableInfo
    Private MostrarTodosCampos As Boolean
    ''' <summary>
    ''' Evaluates calculated columns, UPDATE/INSERT expressions and comparisons that are not
    ''' field-against-constant. Its Variable event is answered by EvalWhere_Variable, which reads
    ''' the current records.
    ''' </summary>
    Private WithEvents EvalWhere As New Solver

    ''' <summary>
    ''' Raised by Execute for a table missing from TableInfo. The handler sets TablePath and
    ''' TableDef; a TableDef left as Nothing fails the statement with ErrorMessage set.
    ''' </summary>
    Public Event GetTableDef(ByVal TableName As String, ByRef TablePath As String, ByRef TableDef As BtrvTableDef)
    Private FuncaoAgregada As Boolean
    ''' <summary>
    ''' vCOUNT counts the rows of one aggregate pass. St holds the status of the last cursor call in
    ''' NextRow, where 0 means success.
    ''' </summary>
    Private vCOUNT As Integer = 0, St As Integer
    ''' <summary>
    ''' Fixed arrays with inclusive VB bounds: 21 criteria, 11 joins and 101 assignments. NCriterios
    ''' and NItensUpdate are the counts in use, and going past a bound throws
    ''' IndexOutOfRangeException.
    ''' </summary>
    Private VetCriterios(20) As TCriterios, NCriterios As Integer
    Private VetJoin(10) As TJoin
    Private VetUpdate(100) As TUpdate, NItensUpdate As Integer
    Private Update, Insert, Delete As String
    Private NJoins As Integer
    ''' <summary>
    ''' Function names that PreparaSelect treats as calculated columns when a select item equals one
    ''' of them. The stored value is just the insertion order.
    ''' </summary>
    Private InternalFunctions As New Hashtable()
    Private TempoSQL As Integer
    ''' <summary>
    ''' ExecuteSQL sets NewQuery on every call, and the next NextRow clears it after starting from
    ''' the first record rather than the next one. Resp and RespAnterior carry the running result of
    ''' AvaliaExpressaoLogica.
    ''' </summary>
    Private NewQuery, Resp, RespAnterior As Boolean
    ''' <summary>
    ''' Loop counter shared by ExecuteSQL and AvaliaExpressaoLogica through Me.I.
    ''' </summary>
    Private I As Integer
    ''' <summary>
    ''' The n from TOP n; 0 means no limit. The select routines return False once RowsAffected
    ''' passes it.
    ''' </summary>
    Private MaxRecordsToReturn As Integer = 0
    Private TipoSQL As eTipoSQL = eTipoSQL.eSelectSimples
    ''' <summary>
    ''' Set by Execute from ListTables(0). Scans, updates and deletes move its cursor, and
    ''' MainTableIndex is its position in Tables.
    ''' </summary>
    Private MainTable As IBtrvTable, MainTableIndex As Integer
    Private mvarDataBaseName As String, mvarHasRows As Boolean
    Private mvarErrorMessage As String, mvarDataBase As String
    ''' <summary>
    ''' When True, Execute lets OtimizaQuery set the main table's index and key range from the
    ''' criteria.
    ''' </summary>
    Private mvarOtimizeSQL As Boolean = True
    Private mvarRowsAffected As Integer
    Private mvarRowsReaded As Integer
    Private mvarConnection As BtrvConnection

    ''' <summary>
    ''' Fills InternalFunctions and starts with an empty catalog; every other constructor chains to
    ''' this one.
    ''' </summary>
    Sub New()
        For Each FunName As String In {"SUBSTRING", "LCASE", "UCASE", "ULCASE", "LTRIM", "RTRIM", "TRIM", "FORMAT", _
                                       "LENGTH", "LEFT", "RIGHT", "TRUNCATE", _
                                       "CURDATE", "CURTIME", "DAY", "MONTH", "YEAR", "DAYOFWEEK", "DAYOFMONTH"}
            InternalFunctions.Add(FunName, InternalFunctions.Count)
        Next
        TableInfo = New ListaBtrieveTableInfo()
    End Sub

    ''' <summary>
    ''' Uses the connection's catalog so that queries share its table definitions. Without a
    ''' connection, a new empty catalog is created again.
    ''' </summary>
    Sub New(ByVal Connection As BtrvConnection)
        Me.New()
        mvarConnection = Connection
        If Not mvarConnection Is Nothing Then
            TableInfo = mvarConnection.TableInfo
        Else
            TableInfo = New ListaBtrieveTableInfo()
        End If
    End Sub

    Sub New(ByVal DataBaseName As String, Optional ByVal Connection As BtrvConnection = Nothing)
        Me.New(Connection)
        mvarDataBaseName = DataBaseName
    End Sub
    ''' <summary>
    ''' Sets SQL, but ExecuteSQL replaces SQL with its own argument before parsing.
    ''' </summary>
    Sub New(ByVal DataBaseName As String, ByVal Query As String, Optional ByVal Connection As BtrvConnection = Nothing)
        Me.New(DataBaseName, Connection)
        Me.SQL = Query
    End Sub

    Property DataBase() As String
        Get
            Return Me.mvarDataBase
        End Get
        Set(ByVal value As String)
            ' Adds a trailing backslash when missing, so "DADOS" becomes "DADOS\" and "DADOS\"
            ' stays as it is. A Nothing value throws on EndsWith.
            mvarDataBase = IIf(value.EndsWith("\"), value, value & "\").ToString
        End Set
    End Property


    Property OtimizeSQL() As Boolean
        Get
            Return Me.mvarOtimizeSQL
        End Get
        Set(ByVal value As Boolean)
            Me.mvarOtimizeSQL = value
        End Set
    End Property

    ReadOnly Property ErrorMessage() As String
        Get
            Return Me.mvarErrorMessage
        End Get
    End Property
    ''' <summary>
    ''' Default property, so q(i) is the size of result column i. SQLFieldCollection.Item returns
    ''' Nothing for an index out of range, and reading FieldSize from it then throws.
    ''' </summary>
    Default ReadOnly Property GetFieldSize(ByVal FieldIndex As Integer) As Integer
        Get
            Return ListFields.Item(FieldIndex).FieldSize
        End Get
    End Property
    ReadOnly Property GetFieldName(ByVal FieldIndex As Integer) As String
        Get
            Return ListFields.Item(FieldIndex).FieldName
        End Get
    End Property
    ReadOnly Property GetFieldType(ByVal FieldIndex As Integer) As Type
        Get
            Return ListFields.Item(FieldIndex).FieldType
        End Get
    End Property
    ''' <summary>
    ''' Milliseconds from Environment.TickCount, measured by whichever of ExecuteSQL, FillSchema or
    ''' Fill ran last.
    ''' </summary>
    ReadOnly Property QueryTime() As Integer
        Get
            Return Me.TempoSQL
        End Get
    End Property
    ReadOnly Property FieldCount() As Integer
        Get
            Return ListFields.Count
        End Get
    End Property
    ReadOnly Property RowsAffected() As Integer
        Get
            Return mvarRowsAffected
        End Get
    End Property

    ''' <summary>
    ''' Counts every record NextRow reads, including those the criteria reject. RowsAffected counts
    ''' only rows returned, updated or deleted.
    ''' </summary>
    ReadOnly Property RowsReaded() As Integer
        Get
            Return Me.mvarRowsReaded
        End Get
    End Property


    Sub AddDataBase(ByVal DataBaseTableDefs As ListaBtrieveTableInfo)
        Me.TableInfo = DataBaseTableDefs
    End Sub

    Sub AddTable(ByVal TableName As String, ByVal Path As String, ByVal TableDef As BtrvTableDef)
        ' Names are uppercased because ExecuteSQL uppercases the statement outside quotes, and
        ' lookups must match that.
        Me.TableInfo.Add(TableName.ToUpper, New BtrieveTableInfo(Path, TableDef))
    End Sub
    Sub AddTable(ByVal TableName As String, ByVal Path As String)
        Me.TableInfo.Add(TableName.ToUpper, New BtrieveTableInfo(Path, Nothing))
    End Sub
    ''' <summary>
    ''' The name is stored as given, not uppercased, so it must already match the uppercased
    ''' statement. Execute leaves tables that are not BtrvTable untouched.
    ''' </summary>
    Sub AddMemoryTable(ByVal TableName As String, ByVal MemoryTable As CALROLIAMemoryTable)
        Me.Tables.Add(TableName, MemoryTable)
    End Sub

    ''' <summary>
    ''' Creates the BtrvTable on first use, taking the catalog entry's ToString as the file name and
    ''' no definition. It then adds a field with an explicit offset and size.
    ''' </summary>
    Sub AddField(ByVal TableName As String, ByVal FieldName As String, ByVal FieldType As Type, ByVal FieldOffSet As Integer, ByVal FieldSize As Integer)
        TableName = TableName.ToUpper
        If Me.Tables.Item(TableName) Is Nothing Then
            Me.Tables.Add(TableName, New BtrvTable(Me.TableInfo.Item(TableName).ToString, Nothing))
        End If
        DirectCast(Tables.Item(TableName), BtrvTable).AddField(FieldName, FieldType, FieldOffSet, FieldSize)
    End Sub
    ''' <summary>
    ''' Unlike the five-argument overload, this builds the table from the catalog's path and
    ''' definition, and passes no size.
    ''' </summary>
    Sub AddField(ByVal TableName As String, ByVal FieldName As String, ByVal FieldType As Type, ByVal FieldOffSet As Integer)
        TableName = TableName.ToUpper
        If Me.Tables.Item(TableName) Is Nothing Then
            Me.Tables.Add(TableName, New BtrvTable(Me.TableInfo.Item(TableName).Path, Me.TableInfo.Item(TableName).TableDef))
        End If
        DirectCast(Tables.Item(TableName), BtrvTable).AddField(FieldName, FieldType, FieldOffSet)
    End Sub

    Sub AddIndex(ByVal TableName As String, ByVal IndexName As String, ByVal ParamArray FieldNames() As String)
        TableName = TableName.ToUpper
        If Me.Tables.Item(TableName) Is Nothing Then
            Me.Tables.Add(TableName, New BtrvTable(Me.TableInfo.Item(TableName).Path, Me.TableInfo.Item(TableName).TableDef))
        End If
        DirectCast(Tables.Item(TableName), BtrvTable).AddIndex(IndexName, FieldNames)
    End Sub

    ''' <summary>
    ''' Normalizes the text, clears per-query state when the text changed, then parses and prepares
    ''' the statement; no row is read here. On a parse or preparation failure it clears
    ''' SQLProcessada, so the next call parses again, and throws an Exception carrying ErrorMessage.
    ''' </summary>
    Sub ExecuteSQL(ByVal pSQL As String)
        Dim B As New StringBuilder, I As Integer, Aspas As Boolean

        Aspas = False
        ' Uppercases everything outside single quotes so that keywords and names match the
        ' uppercase lists, while literals keep their case. For example, "select nome from t where
        ' x='Ana'" becomes "SELECT NOME FROM T WHERE X='Ana'". Each quote toggles Aspas and is
        ' copied too.
        For I = 0 To pSQL.Length - 1
            If pSQL(I) = "'" Then Aspas = Not Aspas
            If Not Aspas Then
                B.Append(pSQL(I).ToString.ToUpper)
            Else
                B.Append(pSQL(I))
            End If
        Next
        Me.SQL = B.ToString
        Me.TempoSQL = Environment.TickCount

        ' Lists and counters are cleared only when the text differs from SQLProcessada. Every
        ' table's range and index are reset, so a range set by OtimizaQuery for an earlier
        ' statement cannot restrict the new scan.
        If Me.SQLProcessada <> SQL Then
            Me.Where = ""
            Me.Update = ""
            Me.Insert = ""
            Me.Delete = ""
            Me.NCriterios = 0
            Me.NJoins = 0
            Me.NItensUpdate = 0

            If ListFields IsNot Nothing Then
                Me.ListFields.Clear()
            End If
            If Not ListTables Is Nothing Then
                ListTables.Clear()
            End If
            If Not GroupBy Is Nothing Then
                Me.GroupBy.Clear()
            End If
            If Not OrderBy Is Nothing Then
                Me.OrderBy.Clear()
            End If
            If Me.Join IsNot Nothing Then
                Me.Join.Clear()
            End If
            If Me.ListAliasTables IsNot Nothing Then
                ListAliasTables.Clear()
            End If
            If Me.Tables IsNot Nothing Then
                For Me.I = 0 To Me.Tables.Count - 1
                    Me.Tables.Item(Me.I).SetRangeOff()
                    Me.Tables.Item(Me.I).IndexNumber = 0
                Next
            End If
        End If
        ' These are reset on every call, so running the same statement again rescans from the
        ' first record.
        Me.mvarRowsAffected = 0
        Me.mvarRowsReaded = 0
        Me.NewQuery = True

        ' Parsing fills the lists cleared above, and Execute resolves them against Tables. Either
        ' step failing leaves the reason in ErrorMessage.
        If Me.SQL <> Me.SQLProcessada Then
            If ParseSQL() Then
                Me.SQLProcessada = Me.SQL
                If Not Execute() Then
                    Me.SQLProcessada = ""
                    Throw New Exception(Me.mvarErrorMessage)
                End If
            Else
                Me.SQLProcessada = ""
                Throw New Exception(Me.mvarErrorMessage)
            End If
        End If
        Me.TempoSQL = Environment.TickCount - Me.TempoSQL
    End Sub

    ''' <summary>
    ''' Runs the statement and returns the first column of the first row, or Nothing when no row
    ''' comes back. The row buffer has a single slot, so it suits only results with one column.
    ''' </summary>
    Function ExecuteScalar(ByVal pSQL As String) As Object
        Try
            Me.ExecuteSQL(pSQL)
            Dim L(0) As Object
            If GetNextRow(L) Then
                Return L(0)
            End If
            Return Nothing
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' For UPDATE, DELETE and INSERT, which has NItensUpdate above 0 as well, GetNextRow is called
    ''' until it returns False so each matching record is changed. The count of changes is then
    ''' returned, which is 1 for a successful INSERT. A SELECT returns 0 without reading any rows.
    ''' </summary>
    Function ExecuteNonQuery(ByVal pSQL As String) As Integer
        Try
            Me.ExecuteSQL(pSQL)
            If Me.NItensUpdate > 0 Or Me.Delete <> "" Then
                Dim Linha(200) As Object
                Me.mvarRowsAffected = 0 : Me.mvarRowsReaded = 0
                While GetNextRow(Linha)
                End While
                Return mvarRowsAffected
            Else
                Return 0
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Binds each table in ListTables to an object in Tables, picks the main table, and prepares
    ''' joins, the statement-specific parts and the criteria. It then sets TipoSQL. It returns
    ''' False, with ErrorMessage set, when a table or join cannot be resolved or a preparation step
    ''' fails.
    ''' </summary>
    Private Function Execute() As Boolean
        Dim Tab As IBtrvTable, LT As String()
        Dim I As Integer, TD As BtrvTableDef, TP As String

        For I = 0 To Me.ListTables.Count - 1
            ' An 'ALIAS=TABLE' entry becomes the alias name and is added to Tables as a second
            ' name for the table object already registered under TABLE, which ParseSELECT listed
            ' just before it.
            If Me.ListTables.Item(I).IndexOf("=") <> -1 Then
                LT = Me.ListTables.Item(I).Split("="c)
                Me.ListTables.Item(I) = LT(0)
                Me.Tables.Add(LT(0), Me.Tables.Item(LT(1)))
            Else
                Tab = Me.Tables.Item(Me.ListTables(I))
                ' Only missing tables or BtrvTable objects are bound to catalog files; other
                ' IBtrvTable kinds, such as memory tables, are used as they are.
                If Tab Is Nothing OrElse TypeOf Tab Is BtrvTable Then
                    If Me.TableInfo.Item(Me.ListTables(I)) Is Nothing Then
                        TD = Nothing : TP = ""
                        RaiseEvent GetTableDef(Me.ListTables(I), TP, TD)
                        If TD Is Nothing Then
                            Me.mvarErrorMessage = "Tabela '" & Me.ListTables(I) & "' não é uma tabela existente no banco de dados."
                            Return False
                        End If
                        Me.TableInfo.Add(Me.ListTables(I), New BtrieveTableInfo(TP, TD))
                    End If
                    If Tab Is Nothing Then
                        Me.Tables.Add(Me.ListTables(I), New BtrvTable(Me.TableInfo.Item(Me.ListTables(I)).Path, Me.TableInfo.Item(Me.ListTables(I)).TableDef))
                    Else
                        ' An existing table is pointed at the catalog path. Its definition is
                        ' replaced only when the catalog holds one, which keeps fields added
                        ' through AddField.
                        Me.Tables.Item(Me.ListTables(I)).FileName = Me.TableInfo.Item(Me.ListTables(I)).Path
                        If Me.TableInfo.Item(Me.ListTables(I).ToString).TableDef IsNot Nothing Then
                            DirectCast(Me.Tables.Item(Me.ListTables(I).ToString), BtrvTable).TableDef = Me.TableInfo.Item(Me.ListTables(I).ToString).TableDef
                        End If
                    End If
                End If
            End If
        Next
        ' The first listed table is the one every statement type scans and changes.
        Me.MainTableIndex = Me.Tables.Find(Me.ListTables.Item(0))
        Me.MainTable = Me.Tables.Item(Me.MainTableIndex)

        If Join.Count <> 0 Then
            If Not PreparaJoin() Then Return False
        Else
            Me.NJoins = 0
        End If

        ' Only one preparation runs: UPDATE, else INSERT, else SELECT when there is no DELETE.
        ' DELETE needs no preparation beyond the criteria.
        If Me.Update <> "" Then
            Me.PreparaUpdate()
        ElseIf Me.Insert <> "" Then
            If Not Me.PreparaInsert() Then Return False
        ElseIf Me.Delete = "" Then
            If Not PreparaSelect() Then Return False
        End If

        ' Criteria are compiled only when there is a WHERE. The index optimization also requires
        ' OtimizeSQL, an indexed main table and no ' OR ' in the text.
        If Me.Where <> "" Then
            Me.OtimizaCriterios(Me.Where)

            If Me.mvarOtimizeSQL AndAlso Me.Tables.Item(Me.ListTables.Item(0)).IsIndexed AndAlso Where.IndexOf(" OR ") = -1 Then Me.OtimizaQuery()
        Else
            Me.NCriterios = 0
        End If
        ' An aggregate select wins. Otherwise, with no assignment items the statement is DELETE, a
        ' one-table SELECT or a join, and with items it is UPDATE or INSERT. An alias adds a
        ' ListTables entry, so "FROM T AS X" already counts as a join here.
        If Not Me.FuncaoAgregada Then
            If Me.NItensUpdate = 0 Then
                If Me.Delete <> "" Then
                    Me.TipoSQL = eTipoSQL.eDelete
                ElseIf Me.ListTables.Count = 1 Then
                    Me.TipoSQL = eTipoSQL.eSelectSimples
                Else
                    Me.TipoSQL = eTipoSQL.eSelectJoin
                End If
            ElseIf Me.Update <> "" Then
                Me.TipoSQL = eTipoSQL.eUpdate
            ElseIf Me.Insert <> "" Then
                Me.TipoSQL = eTipoSQL.eInsert
            End If
        Else
            Me.TipoSQL = eTipoSQL.eSelectFuncaoAgregada
        End If
        Return True
    End Function

    ''' <summary>
    ''' Expands '*' items into concrete fields, detects aggregates, marks calculated columns, and
    ''' binds each plain field to its table index, field index, type and size. It then tries to scan
    ''' the main table on a key that matches ORDER BY. It returns False for a field found in no
    ''' listed table, or for an aggregate mixed with ordinary items.
    ''' </summary>
    Private Function PreparaSelect() As Boolean
        Dim TableIndex As Integer, TF As SQLFieldCollection, Tabela As IBtrvTable
        Dim F As Integer, Campo, TN As String, Itens, Pos As Integer, MesmoNome As Boolean
        Dim ExistAll As ArrayList = New ArrayList()
        Dim M As Boolean = False
        Me.MostrarTodosCampos = False

        ' A lone '*' sets MostrarTodosCampos, which makes the simple scan copy the whole record at
        ' once. Any '*' in a name, including 'T.*', triggers the expansion below.
        If Me.ListFields(0).FieldName = "*" Then M = True : MostrarTodosCampos = True
        If Not M Then
            For F = 0 To Me.ListFields.Count - 1
                If Me.ListFields(F).FieldName.IndexOf("*") <> -1 Then M = True : Exit For
            Next
        End If

        If M Then
            TF = New SQLFieldCollection
            For F = 0 To Me.ListFields.Count - 1
                If Me.ListFields(F).FieldName = "*" OrElse Me.ListFields(F).FieldName.EndsWith(".*") Then
                    ' Expande um campo * para suportar a inclusão de todos os campos quando existe um asterisco
                    ' Procura a posição do separador '.' para identificar o Nome da Tabela que o campo pertence.
                    Pos = Me.ListFields(F).FieldName.IndexOf(".")
                    ' Assume o valor do Nome da tabela corrente caso nenhum nome de tabela tenha sido informado na SELECT.
                    If Pos <> -1 Then
                        TN = Me.ListFields(F).FieldName.Substring(0, Pos)
                    Else
                        TN = Me.ListTables.Item(0)
                    End If
                    ' Obtem o indice da tabela.
                    TableIndex = Me.Tables.Find(TN)
                    ' Obtém a tabela.
                    Tabela = Me.Tables.Item(TableIndex)
                    ' Inclui todos os campos com o nome da tabela.campo
                    For Itens = 0 To Tabela.FieldCount - 1
                        ' The caption gets the 'TABLE.' prefix only when the select list already
                        ' has an item with the same bare name. With SELECT *, CODIGO FROM T, the
                        ' expanded CODIGO column is captioned 'T.CODIGO'.
                        MesmoNome = False
                        If Me.ListFields.Find(Tabela(Itens)) <> -1 Then MesmoNome = True
                        Pos = TF.Add(Tabela(Itens))
                        ' Os nomes dos campos no ResultSet (TableName) deverão conter o Nome da tabela ao qual pertecem
                        ' porque poderá ocorrer de numa query haver campos com o mesmo Nome em tabelas diferentes, 
                        ' campos esses que não pertencem a nenhum INDICE de qualquer tabela.
                        ' Alguns drivers, como o DBDotNet, não renomeiam os campos que tenham o mesmo nome no ResultSet.
                        If Not MesmoNome Then
                            TF(Pos).Caption = TF(Pos).FieldName
                        Else
                            TF(Pos).Caption = TN & "." & TF(Pos).FieldName
                        End If
                        TF(Pos).TableIndex = TableIndex
                        TF(Pos).FieldIndex = Itens
                        TF(Pos).TableName = TN
                        TF(Pos).FieldType = Tabela.FieldType(TF(Pos).FieldName)
                        TF(Pos).BtrieveFieldType = Tabela.FieldBtrieveType(TF(Pos).FieldName)
                        TF(Pos).FieldSize = Tabela.FieldSize(TF(Pos).FieldName)
                    Next
                Else
                    TF.Add(Me.ListFields.Item(F))
                End If
            Next
            ' The expanded list replaces ListFields, so the steps below and the row positions use
            ' it.
            Me.ListFields = TF
        Else
            Me.MostrarTodosCampos = False
        End If

        Dim FAgregada As String
        Me.FuncaoAgregada = False

        ' Each name is cut at '(' and looked up in FA. After the first aggregate, every item must
        ' be an aggregate, and any parameter other than '*' must be a field of the main table,
        ' whose type becomes the column type. The loop then stops.
        For F = 0 To Me.ListFields.Count - 1
            FAgregada = Me.ListFields.Item(F).FieldName
            Pos = FAgregada.IndexOf("(")
            If Pos <> -1 Then FAgregada = FAgregada.Substring(0, Pos)
            If Array.IndexOf(FA, FAgregada) <> -1 Then
                ' Campo é uma função agregada!
                For Itens = 0 To Me.ListFields.Count - 1
                    FAgregada = Me.ListFields.Item(Itens).FieldName
                    Pos = FAgregada.IndexOf("(")
                    If Pos <> -1 Then FAgregada = FAgregada.Substring(0, Pos)
                    If Array.IndexOf(FA, FAgregada) = -1 Then
                        Me.mvarErrorMessage = "Campo '" & FAgregada & "' não é uma função agregada."
                        Return False
                    End If
                    ' In VB, a string compared with Nothing is compared as an empty string, so an
                    ' empty parameter also skips the field check.
                    If Me.ListFields.Item(Itens).Parameter <> Nothing And Me.ListFields.Item(Itens).FieldName <> "*" Then
                        If Me.Tables.Item(Me.ListTables.Item(0)).IsField(Me.ListFields.Item(Itens).Parameter) Then
                            Me.ListFields.Item(Itens).FieldType = Me.Tables.Item(Me.ListTables.Item(0)).FieldType(Me.ListFields.Item(Itens).Parameter)
                            Me.ListFields.Item(Itens).BtrieveFieldType = Me.Tables.Item(Me.ListTables.Item(0)).FieldBtrieveType(Me.ListFields.Item(Itens).Parameter)
                        Else
                            Me.mvarErrorMessage = "Parametro '" & Me.ListFields.Item(Itens).Parameter & "' não é um campo válido da tabela '" & Me.ListTables.Item(0).ToString & "'."
                            Return False
                        End If
                    End If
                Next
                Me.FuncaoAgregada = True
                Exit For
            End If

            ' Names containing '(', an operator sign, or starting with a quote are expressions.
            ' The Solver evaluates them per row, and they are not bound to a field.
            If Me.ListFields.Item(F).FieldName.IndexOfAny("(+-*/".ToCharArray) <> -1 Or Me.ListFields.Item(F).FieldName.Substring(0, 1) = "'" Then
                Me.ListFields.Item(F).IsCalculated = True
            Else
                ' A bare internal function name such as CURDATE is calculated as well, and
                ' Continue For skips field binding for it.
                If Me.InternalFunctions.ContainsKey(Me.ListFields.Item(F).FieldName) Then
                    Me.ListFields.Item(F).IsCalculated = True
                    Continue For
                End If

                Dim EpontoCampo As Boolean = False

                Me.ListFields.Item(F).IsCalculated = False

                ' An unqualified name binds to the first listed table that has it, so when a name
                ' exists in two tables the earlier table wins.
                If Me.ListFields.Item(F).FieldName.IndexOf(".") = -1 Then
                    ' Procura o Nome do campo nas tabelas...
                    For Itens = 0 To Me.ListTables.Count - 1
                        TableIndex = Me.Tables.Find(Me.ListTables.Item(Itens))
                        If Me.Tables.Item(TableIndex).IsField(Me.ListFields.Item(F).FieldName) Then
                            Me.ListFields.Item(F).TableName = Me.ListTables.Item(Itens)
                            Me.ListFields.Item(F).TableIndex = TableIndex
                            Me.ListFields.Item(F).FieldIndex = Me.Tables.Item(TableIndex).FieldIndex(Me.ListFields.Item(F).FieldName)
                            Me.ListFields.Item(F).FieldType = Me.Tables.Item(TableIndex).FieldType(Me.ListFields.Item(F).FieldName)
                            Me.ListFields.Item(F).BtrieveFieldType = Me.Tables.Item(TableIndex).FieldBtrieveType(Me.ListFields.Item(F).FieldName)
                            Me.ListFields.Item(F).FieldSize = Me.Tables.Item(TableIndex).FieldSize(Me.ListFields.Item(F).FieldName)
                            EpontoCampo = True
                            Exit For
                        End If
                    Next
                Else
                    ' A qualified name uses its prefix as the table, falling back to
                    ' ListAliasTables for an alias; a prefix that is neither makes SortedList.Item
                    ' throw KeyNotFoundException. With a single table, the prefix is dropped, so
                    ' SELECT T.CODIGO FROM T yields the column CODIGO.
                    Me.ListFields.Item(F).TableName = Me.ListFields.Item(F).FieldName.Substring(0, Me.ListFields.Item(F).FieldName.IndexOf("."))
                    TableIndex = Me.Tables.Find(Me.ListFields.Item(F).TableName)
                    If TableIndex = -1 Then
                        Me.ListFields.Item(F).TableName = Me.ListAliasTables.Item(Me.ListFields.Item(F).TableName)
                        TableIndex = Me.Tables.Find(Me.ListFields.Item(F).TableName)
                    End If
                    If TableIndex <> -1 Then
                        Me.ListFields.Item(F).TableIndex = TableIndex
                        If Me.ListTables.Count = 1 Then
                            ' Remove o Nome da tabela quando estiver acessando uma única tabela.
                            Me.ListFields.Item(F).FieldName = Me.ListFields.Item(F).FieldName.Substring(Me.ListFields.Item(F).FieldName.IndexOf(".") + 1)
                            Me.ListFields.Item(F).FieldIndex = Me.Tables.Item(TableIndex).FieldIndex(Me.ListFields.Item(F).FieldName)
                            Me.ListFields.Item(F).FieldType = Me.Tables.Item(TableIndex).FieldType(Me.ListFields.Item(F).FieldName)
                            Me.ListFields.Item(F).BtrieveFieldType = Me.Tables.Item(TableIndex).FieldBtrieveType(Me.ListFields.Item(F).FieldName)
                            Me.ListFields.Item(F).FieldSize = Me.Tables.Item(TableIndex).FieldSize(Me.ListFields.Item(F).FieldName)
                        Else
                            Campo = Me.ListFields.Item(F).FieldName.Substring(Me.ListFields.Item(F).FieldName.IndexOf(".") + 1)
                            Me.ListFields.Item(F).FieldIndex = Me.Tables.Item(TableIndex).FieldIndex(Campo)
                            Me.ListFields.Item(F).FieldType = Me.Tables.Item(TableIndex).FieldType(Campo)
                            Me.ListFields.Item(F).BtrieveFieldType = Me.Tables.Item(TableIndex).FieldBtrieveType(Campo)
                            Me.ListFields.Item(F).FieldSize = Me.Tables.Item(TableIndex).FieldSize(Campo)
                        End If
                        EpontoCampo = True
                    End If
                End If
                ' Se nao for ENCONTRADO o nome do campo em alguma tabela da lista, PROVAVELMENTE é um campo
                ' calculado...
                If Not EpontoCampo Then
                    Me.mvarErrorMessage = "Campo '" & Me.ListFields.Item(F).FieldName & "' não pertence a nenhuma tabela"
                    Return False
                End If
            End If
        Next

        'Apos as verificações nos campos, verifica se o ORDER BY pode ser usado como INDEX
        If Not Me.OrderBy Is Nothing Then
            ' Mudando o INDEX de acordo com o ORDER BY, todos os registro são obtidos já na ordem certa.
            ' Se os ultimos campos de uma chave composta não estiverem informados na cláusula ORDER BY, o Toolkit
            ' faz todos os improvisos para obter os dados na ordem correta.
            Itens = Me.Tables.Item(Me.ListTables(0).ToString).KeyNumber(Me.OrderBy.ToArray)
            ' KeyNumber looks for a main-table key made of the ORDER BY columns. When it finds
            ' one, scanning that index returns the rows already in that order. Otherwise the index
            ' left by the criteria or the reset is kept.
            If Itens <> -1 Then
                Me.Tables.Item(Me.ListTables(0).ToString).IndexNumber = Itens
            End If
        End If
        Return True
    End Function


    ''' <summary>
    ''' Turns each Join entry into VetJoin. The side whose table prefix equals the joined table
    ''' becomes Exp1 and must be a key; the other side becomes Exp2. For example, JOIN B ON A.ID =
    ''' B.AID gives Exp1 = B.AID, which must be a key of B, and Exp2 = A.ID. An unqualified side, an
    ''' unknown table or a missing field fails.
    ''' </summary>
    Private Function PreparaJoin() As Boolean
        Dim I As Integer, J As Integer, Z As Integer, Campo As String, F As Integer
        Dim K As Integer, T As String, Itens() As String

        For I = 0 To Join.Count - 1
            Itens = Join(I).Split("|"c)
            Dim Exp1 As Integer, Exp2 As Integer

            ' Itens(1) is the joined table, and Itens(2) and Itens(3) are the two sides of '=';
            ' both sides need a table prefix.
            If Itens(2).IndexOf(".") = -1 Or Itens(3).IndexOf(".") = -1 Then
                Me.mvarErrorMessage = "JOIN: Obrigatório indicar <Tabela>.<Campo>"
                Return False
            End If
            T = Itens(2).Substring(0, Itens(2).IndexOf("."))
            If T = Itens(1) Then
                Exp1 = 2 : Exp2 = 3
            Else
                Exp1 = 3 : Exp2 = 2
            End If
            For J = 2 To 3
                T = Itens(J).Substring(0, Itens(J).IndexOf("."))
                F = Me.Tables.Find(T)
                If F <> -1 Then
                    Select Case J
                        Case Exp1
                            ' Procura o campo da chave!
                            Me.VetJoin(I).Exp1TableIndex = F
                            Campo = Itens(J).Substring(Itens(J).IndexOf(".") + 1)
                            K = Me.Tables.Item(F).FieldIndex(Campo)
                            If K <> -1 Then
                                Me.VetJoin(I).Exp1FieldIndex = K
                            Else
                                Me.mvarErrorMessage = String.Format("JOIN: Campo {0} não existe na tabela {1}", Campo, T)
                                Return False
                            End If
                            ' ExecutaJoin seeks Exp1's table by this key, so a field that forms no
                            ' key on its own rejects the join.
                            Z = Me.Tables.Item(F).KeyNumber(New Object() {Campo})
                            If Z <> -1 Then
                                Me.VetJoin(I).IsKeyExp1 = True
                                Me.VetJoin(I).Exp1KeyIndex = Z
                            Else
                                Me.mvarErrorMessage = String.Format("JOIN: Campo {0} da tabela {1} deve ser obrigatoriamente uma chave", Campo, T)
                                Return False
                            End If
                        Case Exp2
                            ' Procura o campo comum!
                            Me.VetJoin(I).Exp2TableIndex = F
                            Campo = Itens(J).Substring(Itens(J).IndexOf(".") + 1)
                            K = Me.Tables.Item(F).FieldIndex(Campo)
                            If K <> -1 Then
                                Me.VetJoin(I).Exp2FieldIndex = K
                            Else
                                Me.mvarErrorMessage = String.Format("JOIN: Campo {0} não existe na tabela {1}", Campo, T)
                                Return False
                            End If
                            Z = Me.Tables.Item(F).KeyNumber(New Object() {Campo})
                            If Z <> -1 Then
                                Me.VetJoin(I).IsKeyExp2 = True
                                Me.VetJoin(I).Exp2KeyIndex = Z
                            End If
                    End Select
                Else
                    Me.mvarErrorMessage = String.Format("JOIN: Tabela {0} não foi indicada na SELECT/JOIN", T)
                    Return False
                End If
            Next
        Next
        Me.NJoins = Me.Join.Count
        Return True
    End Function

    ''' <summary>
    ''' Compiles Where into VetCriterios, one entry per comparison. Each pass reads the left side up
    ''' to an operator, the operator itself, and the right side up to AND or OR, then rebuilds the
    ''' rest of the text for the next pass. Parentheses are dropped, so grouping is lost and the
    ''' criteria are later combined strictly from left to right.
    ''' </summary>
    Private Sub OtimizaCriterios(ByVal Exp As String)
        Dim OPString As String, Token As String, BOp As String
        Dim Exp1 As New StringBuilder, Exp2 As New StringBuilder, Exp3 As New StringBuilder
        Dim TI As Integer, J As Integer, X As Integer
        Dim Vet() As String

        Me.NCriterios = 0
        ' Otimiza Exp1 --------------------------------------------------------
        While Exp <> ""
            If Exp(0) = "(" Then Exp = Exp.Substring(1)
            Token = UString.GetNextToken(Exp, 0)
            ' Any token that is a substring of "<>=" counts as an operator. An empty token at the
            ' end of the text also stops the loop, because IndexOf("") is 0.
            While "<>=".IndexOf(Token) = -1 AndAlso Token <> "LIKE" AndAlso Token <> "BETWEEN" AndAlso Token <> "IN"
                If Not Token = "(" And Not Token = ")" Then Exp1.Append(Token)
                Token = UString.GetNextToken(Exp)
            End While
            ' Guarda o Operador!
            OPString = Token
            Token = UString.GetNextToken(Exp)
            ' Joins a following '=' or '>' to the operator, so "< =" becomes "<=" and "< >"
            ' becomes "<>".
            If Token = "=" Or Token = ">" Then
                OPString = OPString & Token
                Token = UString.GetNextToken(Exp)
            End If
            ' An operator that is not listed here leaves Op holding whatever was already in this
            ' array slot.
            Select Case OPString
                Case "="
                    Me.VetCriterios(Me.NCriterios).Op = Operadores.opIgual
                Case "<"
                    Me.VetCriterios(Me.NCriterios).Op = Operadores.opMenor
                Case "<="
                    Me.VetCriterios(Me.NCriterios).Op = Operadores.opMenorIgual
                Case ">"
                    Me.VetCriterios(Me.NCriterios).Op = Operadores.opMaior
                Case ">="
                    Me.VetCriterios(Me.NCriterios).Op = Operadores.opMaiorIgual
                Case "<>"
                    Me.VetCriterios(Me.NCriterios).Op = Operadores.opDiferente
                Case "LIKE"
                    Me.VetCriterios(Me.NCriterios).Op = Operadores.opLike
                Case "IN"
                    Me.VetCriterios(Me.NCriterios).Op = Operadores.opIn
            End Select
            Me.VetCriterios(Me.NCriterios).OpStr = OPString
            ' Otimiza Exp2 ---------------------------------------------------------
            While Token <> "AND" AndAlso Token <> "OR" AndAlso Token <> ""
                If Not Token = "(" And Not Token = ")" Then Exp2.Append(Token)
                Token = UString.GetNextToken(Exp)
            End While
            ' Guarda o Boolean Operator
            BOp = Token
            With Me.VetCriterios(Me.NCriterios)
                .Exp1 = Exp1.ToString.Trim(Chr(39))
                ' A left side that starts with a digit or a quote is a constant. Otherwise it is
                ' looked up as an unqualified field across the listed tables, or as TABLE.FIELD or
                ' ALIAS.FIELD, with an alias rewritten to the real table name.
                If Char.IsDigit(Exp1.Chars(0)) Or Exp1.Chars(0) = "'" Then
                    .IsConstantExp1 = True
                Else
                    Dim Achado As Boolean
                    .IsConstantExp1 = False
                    If .Exp1.IndexOf(".") = -1 Then
                        ' verifica se o EXPRESSAO 1 é um Nome de um campo, cujo nome
                        ' pode estar qualificado pelo nome da tabela, ou nao.
                        ' Pesquisa o nome do campo no BD.TABELAS.CAMPOS.NOME
                        Achado = False
                        For TI = 0 To Me.ListTables.Count - 1
                            If Me.Tables.Item(Me.ListTables(TI).ToString).IsField(.Exp1) Then
                                ' IsKeyExp1 is set when the field forms a key by itself. When the
                                ' previous criterion was also a key, the left sides of all
                                ' criteria so far are tested together. For example, with CODIGO =
                                ' 1 AND DATA = 5, if IsKey accepts (CODIGO, DATA), the second
                                ' criterion is flagged IsCompositeKeyExp1, which OtimizaQuery uses
                                ' for two-criterion ranges.
                                .IsKeyExp1 = Me.Tables.Item(Me.ListTables(TI).ToString).IsKey(New String() {.Exp1})
                                If Me.NCriterios > 0 Then
                                    If Me.VetCriterios(Me.NCriterios - 1).IsKeyExp1 Then
                                        Dim CP As String()
                                        ReDim CP(Me.NCriterios)
                                        For X = 0 To Me.NCriterios
                                            CP(X) = Me.VetCriterios(X).Exp1
                                        Next
                                        .IsKeyExp1 = Me.Tables.Item(Me.ListTables(TI).ToString).IsKey(CP)
                                        .IsCompositeKeyExp1 = .IsKeyExp1
                                    Else
                                        .IsCompositeKeyExp1 = False
                                    End If
                                Else
                                    .IsCompositeKeyExp1 = False
                                End If
                                .Exp1FieldIndex = Me.Tables.Item(Me.ListTables(TI).ToString).FieldIndex(.Exp1)
                                ' This is the position in Tables. AvaliaExpressaoLogica compares
                                ' it with the table being filtered, so each criterion is checked
                                ' only while its own table is read.
                                .Exp1TableIndex = Me.Tables.Find(Me.ListTables(TI).ToString)
                                Achado = True
                                Exit For
                            End If
                        Next
                        If Not Achado Then
                            .IsFieldExp1 = False
                        Else
                            .IsFieldExp1 = True
                        End If
                    Else
                        Dim CampoCriterio As String = .Exp1.Substring(.Exp1.IndexOf(".") + 1)
                        Dim TabelaCriterio As String = .Exp1.Substring(0, .Exp1.IndexOf("."))
                        Dim TabelaIndex As Integer = Tables.Find(TabelaCriterio)
                        If TabelaIndex = -1 Then
                            TabelaCriterio = Me.ListAliasTables.Item(TabelaCriterio)
                            TabelaIndex = Tables.Find(TabelaCriterio)
                            If TabelaIndex <> -1 Then
                                ' Se TABELA.CAMPO for igual a ALIAS_DE_TABELA.CAMPO é alterado para TABELAORIGINAL.CAMPO
                                .Exp1 = TabelaCriterio & "." & CampoCriterio
                            End If
                        End If
                        .Exp1TableIndex = TabelaIndex
                        .Exp1FieldIndex = Tables.Item(TabelaIndex).FieldIndex(CampoCriterio)
                        .IsKeyExp1 = Tables.Item(TabelaIndex).IsKey(New String() {CampoCriterio})
                    End If
                End If
                ' IN lists always count as constant. Their values, with quotes trimmed, become
                ' keys of ListaValores: IN ('A','B') gives the keys A and B. A value repeated in
                ' the list makes SortedList.Add throw.
                If Char.IsDigit(Exp2.Chars(0)) OrElse Exp2.Chars(0) = "'" OrElse OPString = "IN" Then
                    .IsConstantExp2 = True
                Else
                    .IsConstantExp2 = False
                End If
                .Exp2 = Exp2.ToString.Trim(Chr(39))
                If OPString = "IN" Then
                    .Exp2 = Exp2.ToString.Trim("("c, ")"c)
                    .ListaValores = New SortedList(Of String, String)
                    Vet = .Exp2.ToString.Split(","c)
                    For J = 0 To Vet.Length - 1
                        VetCriterios(Me.NCriterios).ListaValores.Add(Vet(J).Trim("'"c), Vet(J).Trim("'"c))
                    Next
                End If
                ' A non-constant right side is treated as a field. AvaliaExpressaoLogica still
                ' evaluates it by its text through the Solver, whose Variable handler reads the
                ' current field value.
                If Not .IsConstantExp2 Then
                    .IsFieldExp2 = True
                    .IsConstantExp2 = False
                    If .Exp2.IndexOf(".") = -1 Then
                        ' verifica se o EXPRESSAO 2 é um Nome de um campo... cujo nome
                        ' pode estar qualificado pelo nome da tabela, ou nao.
                        ' Pesquisa o nome do campo no BD.TABELAS.CAMPOS.NOME
                        For TI = 0 To Me.ListTables.Count - 1
                            If Me.Tables.Item(Me.ListTables(TI).ToString).IsField(.Exp2) Then
                                .IsKeyExp2 = Me.Tables.Item(Me.ListTables(TI).ToString).IsKey(New String() {.Exp2})
                                .Exp2FieldIndex = Me.Tables.Item(Me.ListTables(TI).ToString).FieldIndex(.Exp2)
                                .Exp2TableIndex = TI
                                Exit For
                            End If
                        Next
                    Else
                        Dim CampoCriterio As String = .Exp2.Substring(.Exp2.IndexOf(".") + 1)
                        Dim TabelaCriterio As String = .Exp2.Substring(0, .Exp2.IndexOf("."))
                        Dim TabelaIndex As Integer = Tables.Find(TabelaCriterio)
                        If TabelaIndex = -1 Then
                            TabelaCriterio = Me.ListAliasTables.Item(TabelaCriterio)
                            TabelaIndex = Tables.Find(TabelaCriterio)
                            If TabelaIndex <> -1 Then
                                ' Se TABELA.CAMPO for igual a ALIAS_DE_TABELA.CAMPO é alterado para TABELAORIGINAL.CAMPO
                                .Exp2 = TabelaCriterio & "." & CampoCriterio
                            End If
                        End If
                        .Exp2TableIndex = TabelaIndex
                        .Exp2FieldIndex = Tables.Item(TabelaIndex).FieldIndex(CampoCriterio)
                        .IsKeyExp2 = Tables.Item(TabelaIndex).IsKey(New String() {CampoCriterio})
                    End If
                End If
            End With

            ' When a connector was found, it is stored on the current criterion and the count
            ' moves on. The rest of the text is then re-tokenized with spaces restored around AND,
            ' OR, LIKE and IN, ready for the next pass. With no connector, the loop ends.
            If Token <> "" Then
                Select Case BOp
                    Case "AND"
                        Me.VetCriterios(Me.NCriterios).BooleanOp = OpBooleanos.opAnd
                    Case "OR"
                        Me.VetCriterios(Me.NCriterios).BooleanOp = OpBooleanos.opOr
                End Select
                Me.NCriterios += 1
                ' 'Pula' para o próximo critério... 
                Token = UString.GetNextToken(Exp)
                While Token <> ""
                    Select Case Token
                        Case "AND", "OR", "LIKE", "IN"
                            Exp3.Append(" " & Token & " ")
                        Case Else
                            Exp3.Append(Token)
                    End Select
                    Token = UString.GetNextToken(Exp)
                End While
                Exp = Exp3.ToString
            Else
                Exp = ""
            End If
            Exp1 = New StringBuilder
            Exp2 = New StringBuilder
            Exp3 = New StringBuilder
        End While
        ' The final increment counts the last criterion, so NCriterios equals the number of
        ' comparisons, for example 2 for A = 1 AND B = 2.
        Me.NCriterios += 1
    End Sub

    ''' <summary>
    ''' Collects main-table fields that are compared with a constant by an operator compatible
    ''' with Operador; '=' and '&gt;=' pair both ways, and '&lt;=' also takes '=', but '=' takes no
    ''' '&lt;=', whose value would become a lower bound. It keeps the first value per
    ''' field and looks for a key made of those fields. It returns -1 when no key fits, or when
    ''' the key differs from ChaveAtual, which keeps all bounds on one index.
    ''' </summary>
    Private Function ProcuraChaveQuery(ByVal Operador As Operadores, ByVal VetCampos() As String, ByVal VetValores() As Object, ByVal ChaveAtual As Integer) As Integer
        ' Procura uma chave com o maior numero de campos, independente do Operador
        Dim TB, Campo, NT, NomeTabela As String, I, TF, J, K, Pos As Integer
        Dim Bt As IBtrvTable = Me.MainTable

        NT = ""
        NomeTabela = Me.ListTables(0)
        TF = -1
        ' Both arrays belong to the caller and are filled in place. Names are cleared first so
        ' that entries from an earlier call cannot take part in the key search.
        For I = 0 To VetCampos.Length - 1
            VetCampos(I) = ""
        Next
        J = 0
        For I = 0 To Me.NCriterios - 1
            Pos = Me.VetCriterios(I).Exp1.IndexOf(".")
            If Pos <> -1 Then
                TB = Me.VetCriterios(I).Exp1.Substring(0, Pos)
                Campo = Me.VetCriterios(I).Exp1.Substring(Pos + 1)
            Else
                TB = ""
                Campo = Me.VetCriterios(I).Exp1
            End If
            ' NT receives the real table name when the prefix is an alias, so ALIAS.FIELD also
            ' counts as a main-table field.
            If TB <> "" Then
                If Not Me.ListAliasTables.TryGetValue(TB, NT) Then
                    NT = ""
                End If
            Else
                NT = ""
            End If
            If Me.VetCriterios(I).Op = Operador OrElse _
               (Operador = Operadores.opMaiorIgual AndAlso Me.VetCriterios(I).Op = Operadores.opIgual) OrElse _
               (Operador = Operadores.opIgual AndAlso Me.VetCriterios(I).Op = Operadores.opMaiorIgual) OrElse _
               (Operador = Operadores.opMenorIgual AndAlso Me.VetCriterios(I).Op = Operadores.opIgual) Then
                ' Only criteria of the form field-operator-constant on the main table qualify. A
                ' field already collected keeps its first value, so A = 1 AND A = 2 contributes
                ' only 1.
                If Not Me.VetCriterios(I).IsConstantExp1 Then
                    If Me.VetCriterios(I).IsConstantExp2 AndAlso (TB = NomeTabela Or TB = "" Or NT = NomeTabela) Then
                        Dim Achou As Boolean = False
                        For K = 0 To J
                            If VetCampos(K) = Campo Then Achou = True : Exit For
                        Next
                        If Not Achou Then
                            VetCampos(J) = Campo
                            VetValores(J) = Me.VetCriterios(I).Exp2
                            J += 1
                        End If
                    End If
                End If
            End If
        Next
        ' When no key covers every collected field, trailing fields are dropped one at a time
        ' until a key matches or only the first remains. For example, if fields (A, B, C) have no
        ' key but (A, B) do, the result is that key, with C and its value cleared.
        If J > 0 Then
            TF = Bt.KeyNumber(VetCampos)
            If TF = -1 Then
                For I = J - 1 To 1 Step -1
                    If TF <> -1 Then Exit For
                    VetCampos(I) = ""
                    VetValores(I) = ""
                    TF = Bt.KeyNumber(VetCampos)
                Next
            End If
            If TF = ChaveAtual Or ChaveAtual = -1 Then
                Return TF
            End If
        End If
        Return -1
    End Function

    ''' <summary>
    ''' Turns AND-only criteria into a key range on the main table, so the scan starts and stops
    ''' inside the matching keys instead of reading every record. NextRow still checks each record
    ''' with RowIsValid. The first loop tries composite keys through ProcuraChaveQuery; if it sets
    ''' no lower bound, the fallback below handles two criteria or a single key criterion.
    ''' </summary>
    Private Sub OtimizaQuery()
        Dim I, Z As Integer
        Dim I1, I2 As Boolean
        Dim Bt As IBtrvTable = Me.MainTable
        Dim TF As Integer
        Dim Todas_Expressoes_OK As Boolean

        I1 = False : I2 = False

        ' Se todas operações forem de <E>, there is hope!
        TF = -1
        Todas_Expressoes_OK = True
        ' Only the connectors of the criteria before the last one are links, so a single OR among
        ' them abandons the optimization.
        For I = 0 To Me.NCriterios - 2
            Todas_Expressoes_OK = Todas_Expressoes_OK And (Me.VetCriterios(I).BooleanOp = OpBooleanos.opAnd)
        Next

        If Not Todas_Expressoes_OK Then Exit Sub

        ' These arrays are sized to the criteria count and refilled by each ProcuraChaveQuery
        ' call. TF carries the chosen key, so later calls accept only that same index.
        Dim CampoChave(Me.NCriterios - 1) As String, ValorChave(Me.NCriterios - 1) As Object

        ' Procura primeiro chaves de vários segmentos de chaves compostas
        For I = 0 To Me.NCriterios - 1
            ' Pesquisa a chave com + campos e campos correspondentes
            TF = ProcuraChaveQuery(Me.VetCriterios(I).Op, CampoChave, ValorChave, TF)

            If TF <> -1 Then
                Bt.IndexNumber = TF
                ' I1 marks the lower bound as set and I2 the upper one, and the first bound of
                ' each kind wins. The Boolean is True for inclusive bounds (=, >=, <=) and False
                ' for > and <. An equality sets both bounds, the upper one from fields compared by
                ' '<=' or '='. For example, A = 5 AND B <= 9, with key (A, B) found both times,
                ' gives lower (5) and upper (5, 9).
                Select Case Me.VetCriterios(I).Op
                    Case Operadores.opIgual
                        If Not I1 Then
                            Bt.SetMinRangeCompositeKey(CampoChave, ValorChave, True)
                            I1 = True
                        End If
                        If Not I2 Then
                            Dim CampoChave2(Me.NCriterios) As String, ValorChave2(Me.NCriterios) As Object
                            Z = ProcuraChaveQuery(Operadores.opMenorIgual, CampoChave2, ValorChave2, TF)
                            If Z <> -1 Then
                                Bt.SetMaxRangeCompositeKey(CampoChave2, ValorChave2, True)
                            Else
                                Bt.SetMaxRangeCompositeKey(CampoChave, ValorChave, True)
                            End If
                            I2 = True
                        End If
                    Case Operadores.opMaiorIgual
                        If Not I1 Then
                            Bt.SetMinRangeCompositeKey(CampoChave, ValorChave, True)
                            I1 = True
                        End If
                    Case Operadores.opMenorIgual
                        If Not I2 Then
                            Bt.SetMaxRangeCompositeKey(CampoChave, ValorChave, True)
                            I2 = True
                        End If
                    Case Operadores.opMaior
                        If Not I1 Then
                            Bt.SetMinRangeCompositeKey(CampoChave, ValorChave, False)
                            I1 = True
                        End If
                    Case Operadores.opMenor
                        If Not I2 Then
                            Bt.SetMaxRangeCompositeKey(CampoChave, ValorChave, False)
                            I2 = True
                        End If
                End Select
            End If
            ' Stops as soon as both bounds are set.
            If I1 And I2 Then Exit For
        Next

        'Otimiza codigo não feito acima
        If I1 Then Exit Sub

        ' Query com duas expressões usando a mesma chave!
        ' Quando ambas expressões são de MaiorIgual (>=) e MenorIgual (<=) implica na
        ' utilização de um dos campos da chave como campos STATIC!
        'MAQUINA= O AND BARRA=132 AND DATA>=1281 AND DATA<=1500
        If Me.NCriterios = 2 AndAlso Me.VetCriterios(0).IsKeyExp1 AndAlso Me.VetCriterios(1).IsKeyExp1 AndAlso _
           Me.VetCriterios(0).BooleanOp = OpBooleanos.opAnd AndAlso _
           Me.VetCriterios(0).OpStr <> "<>" AndAlso Me.VetCriterios(1).OpStr <> "<>" Then
            ' The same field on both sides becomes a range on that field's key. The BETWEEN
            ' rewrite from ParseWHERE, '>=' then '<=', takes the first branch: VALOR >= 10 AND
            ' VALOR <= 20 sets the range 10 to 20. A '>' first takes its upper bound from '<' or
            ' '<=' in either form.
            If Me.VetCriterios(0).Exp1 = Me.VetCriterios(1).Exp1 Then
                Bt.IndexNumber = Bt.KeyNumber(New Object() {Me.VetCriterios(0).Exp1})
                If Me.VetCriterios(0).Op = Operadores.opMaiorIgual And Me.VetCriterios(1).Op = Operadores.opMenorIgual Then
                    Bt.SetRange(Me.VetCriterios(0).Exp1, Me.VetCriterios(0).Exp2, Me.VetCriterios(1).Exp2)
                ElseIf Me.VetCriterios(0).Op = Operadores.opMaiorIgual And Me.VetCriterios(1).Op = Operadores.opMenor Then
                    Bt.SetMinRange(Me.VetCriterios(0).Exp1, Me.VetCriterios(0).Exp2, True)
                    Bt.SetMaxRange(Me.VetCriterios(1).Exp1, Me.VetCriterios(1).Exp2, False)
                ElseIf Me.VetCriterios(0).Op = Operadores.opMaior Then
                    Bt.SetMinRange(Me.VetCriterios(0).Exp1, Me.VetCriterios(0).Exp2, False)
                    If Me.VetCriterios(1).Op = Operadores.opMenor OrElse Me.VetCriterios(1).Op = Operadores.opMenorIgual Then
                        Bt.SetMaxRange(Me.VetCriterios(0).Exp1, Me.VetCriterios(1).Exp2, Me.VetCriterios(1).Op = Operadores.opMenorIgual)
                    End If
                ElseIf Me.VetCriterios(0).Op = Operadores.opMenorIgual And Me.VetCriterios(1).Op = Operadores.opMaiorIgual Then
                    Bt.SetRange(Me.VetCriterios(0).Exp1, Me.VetCriterios(1).Exp2, Me.VetCriterios(0).Exp2)
                    ' Aqui os valores ficam invertidos porque o FlashKey sempre faz um GET_LE... isso é o MAXIMO! O outro valor é usado para
                    ' determinar os limites em que um GET_PREV será processado...
                ElseIf Me.VetCriterios(0).Op = Operadores.opMenorIgual And Me.VetCriterios(1).Op = Operadores.opMaior Then
                    Bt.SetMinRange(Me.VetCriterios(0).Exp1, Me.VetCriterios(1).Exp2, False)
                    Bt.SetMaxRange(Me.VetCriterios(0).Exp1, Me.VetCriterios(0).Exp2, True)
                End If
            ElseIf Me.VetCriterios(1).IsCompositeKeyExp1 And Me.VetCriterios(0).Op = Me.VetCriterios(1).Op Then
                Bt.IndexNumber = Bt.KeyNumber(New Object() {Me.VetCriterios(0).Exp1, Me.VetCriterios(1).Exp1})
                If Me.VetCriterios(0).Op = Operadores.opIgual Then
                    DirectCast(Bt, BtrvTable).SetMinRangeCompositeKey(Me.VetCriterios(0).Exp1 & "," & Me.VetCriterios(1).Exp1, True, New Object() {Me.VetCriterios(0).Exp2, Me.VetCriterios(1).Exp2})
                    DirectCast(Bt, BtrvTable).SetMaxRangeCompositeKey(Me.VetCriterios(0).Exp1 & "," & Me.VetCriterios(1).Exp1, True, New Object() {Me.VetCriterios(0).Exp2, Me.VetCriterios(1).Exp2})
                ElseIf Me.VetCriterios(0).Op = Operadores.opMenor Or Me.VetCriterios(0).Op = Operadores.opMenorIgual Then
                    DirectCast(Bt, BtrvTable).SetMaxRangeCompositeKey(Me.VetCriterios(0).Exp1 & "," & Me.VetCriterios(1).Exp1, Me.VetCriterios(0).Op = Operadores.opMenorIgual, New Object() {Me.VetCriterios(0).Exp2, Me.VetCriterios(1).Exp2})
                ElseIf Me.VetCriterios(0).Op = Operadores.opMaior Or Me.VetCriterios(0).Op = Operadores.opMaiorIgual Then
                    DirectCast(Bt, BtrvTable).SetMinRangeCompositeKey(Me.VetCriterios(0).Exp1 & "," & Me.VetCriterios(1).Exp1, Me.VetCriterios(0).Op = Operadores.opMaiorIgual, New Object() {Me.VetCriterios(0).Exp2, Me.VetCriterios(1).Exp2})
                End If
            End If
        ElseIf Me.VetCriterios(0).IsKeyExp1 AndAlso Me.VetCriterios(0).BooleanOp = OpBooleanos.opAnd Then
            ' Otherwise only the first criterion shapes the range: equality gives a one-value
            ' range, and the other operators give one bound with the inclusive flag taken from the
            ' operator.
            Bt.IndexNumber = Bt.KeyNumber(New Object() {Me.VetCriterios(0).Exp1})
            If Me.VetCriterios(0).Op = Operadores.opIgual Then
                Bt.SetRange(Me.VetCriterios(0).Exp1, Me.VetCriterios(0).Exp2, Me.VetCriterios(0).Exp2)
            ElseIf Me.VetCriterios(0).Op = Operadores.opMenor Or Me.VetCriterios(0).Op = Operadores.opMenorIgual Then
                Bt.SetMaxRange(Me.VetCriterios(0).Exp1, Me.VetCriterios(0).Exp2, Me.VetCriterios(0).Op = Operadores.opMenorIgual)
            ElseIf Me.VetCriterios(0).Op = Operadores.opMaior Or Me.VetCriterios(0).Op = Operadores.opMaiorIgual Then
                Bt.SetMinRange(Me.VetCriterios(0).Exp1, Me.VetCriterios(0).Exp2, Me.VetCriterios(0).Op = Operadores.opMaiorIgual)
            End If
        End If
        ' KeyNumber returns -1 when no key matches, and index 0 is used instead.
        If Bt.IndexNumber < 0 Then Bt.IndexNumber = 0
    End Sub

    ''' <summary>
    ''' Resolves each assignment's field index in the main table. Without a column list, value i
    ''' goes to field i and takes that field's name, so INSERT INTO T VALUES (1,'X') fills fields 0
    ''' and 1. With a list, every name must exist in the table.
    ''' </summary>
    Private Function PreparaInsert() As Boolean
        Dim I, J As Integer

        ' Verifica se foram informados campos e valores diferentes para cada comando - Campo=Valor
        For I = 0 To Me.NItensUpdate - 1
            If Me.VetUpdate(I).FieldName Is Nothing Then
                Me.VetUpdate(I).FieldName = Me.Tables.Item(Me.ListTables.Item(0))(I)
                J = I
            Else
                J = Me.Tables.Item(Me.ListTables(0)).FieldIndex(Me.VetUpdate(I).FieldName)
            End If

            If J <> -1 Then
                Me.VetUpdate(I).FieldIndex = J
            Else
                Me.mvarErrorMessage = String.Format("INSERT: Campo '{0}' não existe na tabela '{1}'", Me.VetUpdate(I).FieldName, Me.ListTables(0).ToString)
                Return False
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' Splits the SET text into VetUpdate items and binds each target field to a listed table; an
    ''' unqualified name goes to the first table that has it. A value counts as a constant when it
    ''' starts with a digit or a quote, or is DEFAULT, and a quoted constant has its quotes removed.
    ''' </summary>
    Private Sub PreparaUpdate()
        Dim Campo, Token, TEXTO As String, I As Integer
        Dim Exp1 As StringBuilder, Exp2 As StringBuilder

        Exp1 = New StringBuilder : Exp2 = New StringBuilder
        TEXTO = Me.Update
        While TEXTO <> ""
            Campo = UString.GetNextToken(TEXTO, 0)
            Token = UString.GetNextToken(TEXTO)
            Token = UString.GetNextToken(TEXTO)
            While Token <> "," AndAlso Token <> ""
                If Not Token = "(" And Not Token = ")" Then Exp1.Append(Token)
                Token = UString.GetNextToken(TEXTO)
            End While
            ' Verifica se o campo do UPDATE é um Nome de uma tabela pela informação PROPRIEDADE_TABELA.CAMPO
            If Campo.IndexOf(".") = -1 Then
                For I = 0 To Me.ListTables.Count - 1
                    If Me.Tables.Item(Me.ListTables(I).ToString).IsField(Campo) Then
                        Me.VetUpdate(Me.NItensUpdate).FieldIndex = Me.Tables.Item(Me.ListTables(I).ToString).FieldIndex(Campo)
                        Me.VetUpdate(Me.NItensUpdate).TableIndex = I
                        Exit For
                    End If
                Next
            Else
                Me.VetUpdate(Me.NItensUpdate).TableIndex = Me.Tables.Find(Campo.Substring(0, Campo.IndexOf(".")))
                Campo = Campo.Substring(Campo.IndexOf(".") + 1)
                Me.VetUpdate(Me.NItensUpdate).FieldIndex = Me.Tables.Item(Me.VetUpdate(Me.NItensUpdate).TableIndex).FieldIndex(Campo)
            End If

            Me.VetUpdate(Me.NItensUpdate).Exp = Exp1.ToString
            If Char.IsDigit(Exp1.Chars(0)) Or Exp1.Chars(0) = "'" Or Me.VetUpdate(Me.NItensUpdate).Exp = "DEFAULT" Then
                Me.VetUpdate(Me.NItensUpdate).ExpressaoConstante = True
                ' Se a expressão for uma string, então tira os caracteres de valor limites, ' '
                If Exp1.Chars(0) = "'" Then Me.VetUpdate(Me.NItensUpdate).Exp = Me.VetUpdate(Me.NItensUpdate).Exp.Trim(Chr(39))
            Else
                Me.VetUpdate(Me.NItensUpdate).ExpressaoConstante = False
            End If

            ' After a comma, the remaining text is rejoined without spaces for the next pass. The
            ' last item is counted by the increment after the loop.
            If Token <> "" Then
                Me.NItensUpdate += 1
                Token = UString.GetNextToken(TEXTO)
                While Token <> ""
                    Exp2.Append(Token)
                    Token = UString.GetNextToken(TEXTO)
                End While
                TEXTO = Exp2.ToString
            Else
                TEXTO = ""
            End If

            Exp1 = New StringBuilder : Exp2 = New StringBuilder
        End While
        Me.NItensUpdate += 1
    End Sub

    ''' <summary>
    ''' Builds the columns with FillSchema, which also runs the statement, then adds one DataRow per
    ''' result row. For UPDATE, INSERT and DELETE, the rows are only drained so that the changes
    ''' happen, and the table keeps its columns but no rows.
    ''' </summary>
    Sub Fill(ByVal pSQL As String, ByVal Table As DataTable)
        Dim Tempo As Integer = Environment.TickCount

        FillSchema(pSQL, Table)
        If Me.NItensUpdate = 0 And Me.Delete = "" Then
            ' The buffer matches the column count. Rows.Add takes the values into a new row, so
            ' the same array can be reused for every row.
            Dim Linha(Table.Columns.Count - 1) As Object

            While GetNextRow(Linha)
                Table.Rows.Add(Linha)
            End While
        Else
            Dim Linha(200) As Object
            While GetNextRow(Linha)
            End While
            Me.TempoSQL = Environment.TickCount - Tempo
        End If
    End Sub

    Sub Fill(ByVal pSQL As String, ByVal DS As DataSet)
        Dim Tab As DataTable = New DataTable()
        Me.Fill(pSQL, Tab)
        DS.Tables.Add(Tab)
    End Sub

    Sub Fill(ByVal pSQL As String, ByVal DS As DataSet, ByVal srcTable As String)
        Dim Tab As DataTable = New DataTable()
        Me.Fill(pSQL, Tab)
        Tab.TableName = srcTable
        DS.Tables.Add(Tab)
    End Sub
    ''' <summary>
    ''' Returns a new DataSet that holds just the result table.
    ''' </summary>
    Function Fill(ByVal pSQL As String) As DataSet
        Dim Tab As DataTable, DS As DataSet

        DS = New DataSet
        Tab = New DataTable
        Me.Fill(pSQL, Tab)
        DS.Tables.Add(Tab)
        Return DS
    End Function
    ' FillSchema
    Sub FillSchema(ByVal pSQL As String, ByVal Table As DataTable)
        ' Runs the statement and adds one DataColumn per result column. Select fields get their
        ' field type and calculated columns get String. UPDATE and INSERT items take the target
        ' field's name and type, and aggregates take their parameter's type or Int32 when none was
        ' set, as for COUNT. No rows are read here.
        Dim RC As DataColumn, J As Integer, Tempo As Integer = Environment.TickCount

        ExecuteSQL(pSQL)
        If Not Me.FuncaoAgregada Then
            If Me.NItensUpdate = 0 Then
                ' Simula apenas utilizando as colunas da SELECT!
                For J = 0 To Me.ListFields.Count - 1
                    If Not Me.ListFields.Item(J).IsCalculated Then
                        RC = New DataColumn()
                        RC.ColumnName = Me.ListFields.Item(J).FieldName
                        RC.Caption = Me.ListFields(J).Caption
                        RC.AllowDBNull = True
                        RC.DataType = Me.ListFields.Item(J).FieldType
                        Table.Columns.Add(RC)
                    Else
                        ' Campo Calculado retorna um campo STRING
                        RC = New DataColumn()
                        RC.ColumnName = Me.ListFields.Item(J).FieldName
                        RC.Caption = Me.ListFields.Item(J).Caption
                        RC.DataType = Type.GetType("System.String")
                        Table.Columns.Add(RC)
                    End If
                Next
            Else
                'Retorna o nome E TIPO dos campos para operações como INSERT, UPDATE e por diante...
                For J = 0 To Me.NItensUpdate - 1
                    RC = New DataColumn()
                    RC.ColumnName = Me.Tables.Item(Me.VetUpdate(J).TableIndex)(Me.VetUpdate(J).FieldIndex)
                    RC.Caption = RC.ColumnName
                    RC.DataType = Me.Tables.Item(Me.VetUpdate(J).TableIndex).FieldType(Me.VetUpdate(J).FieldIndex)
                    Table.Columns.Add(RC)
                Next
            End If
        Else
            'FuncaoAgregada!
            For J = 0 To Me.ListFields.Count - 1
                RC = New DataColumn()
                RC.ColumnName = Me.ListFields.Item(J).FieldName
                RC.Caption = Me.ListFields(J).Caption
                If Not IsNothing(Me.ListFields.Item(J).FieldType) Then
                    RC.DataType = Me.ListFields.Item(J).FieldType
                Else
                    RC.DataType = Type.GetType("System.Int32")
                End If
                Table.Columns.Add(RC)
            Next
        End If
        Me.TempoSQL = Environment.TickCount - Tempo
    End Sub

    Function FillSchema(ByVal pSQL As String) As DataTable
        Dim Tab As DataTable = New DataTable()
        Me.FillSchema(pSQL, Tab)
        Return Tab
    End Function

    Sub FillSchema(ByVal pSQL As String, ByVal DS As DataSet)
        Dim Tab As DataTable = New DataTable()
        Me.FillSchema(pSQL, Tab)
        DS.Tables.Add(Tab)
    End Sub

    ''' <summary>
    ''' Peeks at the first word without consuming it and hands over to the matching parser; any
    ''' other word is an error.
    ''' </summary>
    Private Function ParseSQL() As Boolean
        Dim Token As String

        Token = UString.GetNextToken(Me.SQL, 0)
        Select Case Token
            Case "SELECT"
                Return Me.ParseSELECT
            Case "UPDATE"
                Return Me.ParseUPDATE
            Case "INSERT"
                Return Me.ParseINSERT
            Case "DELETE"
                Return Me.ParseDELETE
        End Select
        Me.mvarErrorMessage = "'SELECT, UPDATE, DELETE ou INSERT' esperado"
        Return False
    End Function

    ''' <summary>
    ''' Accepts DELETE [FROM] table [WHERE ...]. The table name also marks the statement as DELETE
    ''' through the Delete field. A missing name, or WHERE right after DELETE, is rejected.
    ''' </summary>
    Private Function ParseDELETE() As Boolean
        Dim Token As String

        Token = UString.GetNextToken(SQL)
        If Token = "" Or Token = "WHERE" Then
            mvarErrorMessage = "DELETE: <FROM> ou 'Nome da tabela' esperado."
            Return False
        End If
        If Token = "FROM" Then Token = UString.GetNextToken(SQL)
        ListTables.Add(Token)
        Delete = Token
        Token = UString.GetNextToken(SQL)
        If Token = "WHERE" Then If ParseWHERE() = "ERRO" Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Reads a comma-separated table list up to SET, then collects the assignments up to WHERE into
    ''' Update. The tokens are joined without spaces, and PreparaUpdate later splits that string at
    ''' commas.
    ''' </summary>
    Private Function ParseUPDATE() As Boolean
        Dim Token As String, Exp As StringBuilder

        Exp = New StringBuilder
        Token = UString.GetNextToken(SQL)
        Do
            Me.ListTables.Add(Token)
            Token = UString.GetNextToken(SQL)
            If Token <> "," Then Exit Do
            Token = UString.GetNextToken(SQL)
        Loop

        If Me.ListTables.Count = 0 Then
            Me.mvarErrorMessage = "UPDATE: Lista de tabelas esperada."
            Return False
        End If

        If Token <> "SET" Then
            Me.mvarErrorMessage = "UPDATE: 'SET' esperado."
            Return False
        End If

        ' Campo1=Expressao1, Campo3=Ultima_Expressao
        ' Depois de SET
        ' Pegando a Lista de Campos que serão modificados...
        Token = UString.GetNextToken(SQL)
        While Token <> "WHERE" And Token <> ""
            Exp.Append(Token)
            Token = UString.GetNextToken(SQL)
        End While
        ' ARMAZENA A EXPRESSAO de CAMPO1=VALOR1, CAMPO2=VALOR2
        Me.Update = Exp.ToString
        If Token = "WHERE" Then If ParseWHERE() = "ERRO" Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Accepts INSERT [INTO] table [WITH] [(columns)] VALUES (values). The column text is trimmed
    ''' of parentheses and split at commas into VetUpdate names. Values are read one by one with
    ''' quotes and spaces stripped, and every value is stored as a constant.
    ''' </summary>
    Private Function ParseINSERT() As Boolean
        Dim Token, Exp As String, Vet(200) As String, Tok As String
        Dim Itens, I As Integer

        Token = UString.GetNextToken(SQL)
        If Token = "INTO" Then Token = UString.GetNextToken(SQL)
        ListTables.Add(Token)
        If ListTables.Count = 0 Then
            Me.mvarErrorMessage = "INSERT: Nome da tabela esperado"
            Return False
        End If
        Token = UString.GetNextToken(SQL)
        If Token = "WITH" Then Token = UString.GetNextToken(SQL)

        If Token <> "VALUES" Then
            Token = Token.Trim("("c, ")"c)
            Vet = Token.Split(","c)
            Me.NItensUpdate = Vet.Length
            For I = 0 To Me.NItensUpdate - 1
                Me.VetUpdate(I).FieldName = Vet(I).Trim().ToUpper
                Me.VetUpdate(I).TableIndex = 0
            Next
            Token = UString.GetNextToken(SQL)
        End If

        If Token <> "VALUES" Then
            Me.mvarErrorMessage = "INSERT: 'VALUES' + lista de valores esperado"
            Return False
        End If

        Token = UString.GetNextToken(SQL)
        Exp = Token.Trim("("c, ")"c)
        I = 0
        Tok = UString.GetNextToken(Exp, I, 0)

        Itens = 0
        While Tok <> ""
            If Tok <> "," Then Vet(Itens) = Tok.Trim(" "c, Chr(39)) : Itens += 1
            Tok = UString.GetNextToken(Exp)
        End While
        ' O numero de campos informados na INSERT pode ser menor que o número de campos de uma tabela.
        If Me.NItensUpdate <> Itens And Me.NItensUpdate <> 0 Then
            Me.mvarErrorMessage = "INSERT: Número de valores informados na INSERT é diferente do número de campos"
            Return False
        End If
        ' Transforma o INSERT para INSERT FIELD.....FIELDVALUES em UM ITEM de atribuição de valores..
        If Me.NItensUpdate <> 0 Then
            For I = 0 To Itens - 1
                Me.VetUpdate(I).Exp = Vet(I).Trim(" "c, Chr(39))
                Me.VetUpdate(I).ExpressaoConstante = True
            Next
        Else
            For I = 0 To Itens - 1
                Me.VetUpdate(I).Exp = Vet(I).Trim(" "c, Chr(39))
                Me.VetUpdate(I).FieldName = Nothing
                Me.VetUpdate(I).FieldIndex = I
                Me.VetUpdate(I).TableIndex = 0
                Me.VetUpdate(I).ExpressaoConstante = True
            Next
            Me.NItensUpdate = Itens
        End If
        ' Any non-empty text here makes Execute take the INSERT path.
        Me.Insert = "Ok"
        Return True
    End Function

    ''' <summary>
    ''' Reads an optional TOP n, then the select list up to FROM. An item's tokens are joined until
    ''' a comma, AS or FROM. Next come the FROM list with optional AS aliases, then JOIN clauses and
    ''' WHERE. At most one of ORDER BY or GROUP BY follows, since each returns straight away.
    ''' </summary>
    Private Function ParseSELECT() As Boolean
        ' SELECT [<TABELA.>]CAMPO1, .... [<TABELA.CAMPON> AS Nome da Caption]
        Dim Token, NomeTabela, Campo As String, Pr As Integer
        Dim P As New StringBuilder, TI As Integer

        Token = UString.GetNextToken(SQL)
        ' Obtém o número de registros a serem retornados pela query (TOP 20 FROM..., TOP 1 FROM ()...)
        If Token = "TOP" Then
            Token = UString.GetNextToken(SQL)
            ' Val reads the leading number, so TOP 20 gives 20 and a word gives 0, which means no
            ' limit.
            MaxRecordsToReturn = CInt(Val(Token))
            Token = UString.GetNextToken(SQL)
        Else
            MaxRecordsToReturn = 0
        End If
        While Token <> "FROM" AndAlso Token <> ""
            If Token = "," Then Token = UString.GetNextToken(SQL)
            P.Append(Token)
            Token = UString.GetNextToken(SQL)
            While Token <> "," AndAlso Token <> "AS" AndAlso Token <> "FROM" AndAlso Token <> ""
                P.Append(Token)
                Token = UString.GetNextToken(SQL)
            End While
            Campo = P.ToString
            P.Remove(0, P.Length)
            If Campo.IndexOfAny("+-*/") <> -1 Then
                TI = Me.ListFields.Add(Campo)
                Me.ListFields.Item(TI).IsCalculated = True
            Else
                ' COUNT(CODIGO) becomes FieldName COUNT with Parameter CODIGO; TrimEnd removes the
                ' closing parenthesis.
                Pr = Campo.IndexOf("(")
                If Pr <> -1 Then
                    TI = Me.ListFields.Add(Campo.Substring(0, Pr))
                    Me.ListFields.Item(TI).Parameter = Campo.Substring(Pr + 1).TrimEnd(")"c)
                Else
                    TI = Me.ListFields.Add(Campo)
                End If
            End If
            ' The caption defaults to the field name, and AS takes the next token as the caption
            ' instead.
            If Token = "AS" Then
                Token = UString.GetNextToken(SQL)
                Me.ListFields.Item(TI).Caption = Token
                Token = UString.GetNextToken(SQL)
            Else
                Me.ListFields.Item(TI).Caption = Me.ListFields.Item(TI).FieldName
            End If
        End While

        If Me.ListFields.Count = 0 Then
            Me.mvarErrorMessage = "Lista de campos esperada."
            Return False
        End If

        ' Lista de tabelas da query separadas por vírgula!
        Token = UString.GetNextToken(SQL)
        Do
            Me.ListTables.Add(Token)
            NomeTabela = Token
            Token = UString.GetNextToken(SQL)
            If Token = "," Then
                Token = UString.GetNextToken(SQL)
            ElseIf Token = "AS" Then
                ' FROM T AS X records X -> T in ListAliasTables and adds 'X=T' to ListTables,
                ' which Execute turns into a second name for the same table object.
                Token = UString.GetNextToken(SQL)
                Me.ListAliasTables.Add(Token, NomeTabela)
                Me.ListTables.Add(Token & "=" & NomeTabela)
                Token = UString.GetNextToken(SQL)
                If Token <> "," Then Exit Do
                Token = UString.GetNextToken(SQL)
            Else
                Exit Do
            End If
        Loop

        If Me.ListTables.Count = 0 Then
            Me.mvarErrorMessage = "Lista de tabelas esperada."
            Return False
        End If

        If Token = "JOIN" Or Token = "INNER" Or Token = "OUTER" Or Token = "LEFT" Or Token = "RIGHT" Then
            Token = ParseJOIN(Token)
            If Token = "ERRO" Then Return False
        End If

        ' ParseWHERE returns the token that stopped it (ORDER, GROUP or an empty string), or
        ' 'ERRO' on failure.
        If Token = "WHERE" Then Token = ParseWHERE()
        If Token = "ORDER" Then
            Return ParseORDERBY()
        ElseIf Token = "GROUP" Then
            Return ParseGROUPBY()
        ElseIf Token = "ERRO" Then
            Return False
        ElseIf Token <> "" Then
            Me.mvarErrorMessage = "'WHERE, ORDER BY ou GROUP BY' esperado"
            Return False
        End If
        Return True
    End Function


    ''' <summary>
    ''' Copies the WHERE clause into Where token by token until ORDER, GROUP or the end, adding a
    ''' space after most tokens. It replaces subqueries with their results and rewrites X BETWEEN A
    ''' AND B as X &gt;=A AND X&lt;=B, using Pr, the previous token, as the field. It returns the
    ''' stop token or 'ERRO'.
    ''' </summary>
    Private Function ParseWHERE() As String
        Dim Token As String, P As StringBuilder, Pr As String, Item As Integer

        P = New StringBuilder
        Pr = ""
        Token = UString.GetNextToken(SQL)

        While Token <> "ORDER" And Token <> "GROUP" And Token <> ""
            ' A subquery is replaced by its values: inside IN they form a parenthesized comma
            ' list, and elsewhere one quoted string. An empty result adds nothing.
            If Token(0) = "(" AndAlso Token.Length > 7 AndAlso Token.Substring(0, 7) = "(SELECT" Then
                Dim Query As String = ExecutaSelectRecursiva(Token.Trim("("c, ")"c))
                If Query <> "" Then
                    If Pr = "IN" Then
                        P.Append("(" & Query & ")")
                    Else
                        P.Append("'" & Query & "'")
                    End If
                End If
                ' The subquery moved the shared token position; Item puts it back after the
                ' subquery's text.
                Token = UString.GetNextToken(SQL, Item)
            Else
                If Token <> "," And Not Token = "(" And Not Token = ")" Then
                    If Token = "BETWEEN" Then
                        P.Append(">=")
                        Token = UString.GetNextToken(SQL, Item, -1)
                        P.Append(Token)
                        Token = UString.GetNextToken(SQL, Item, -1)
                        If Token <> "AND" Then
                            Me.mvarErrorMessage = "BETWEEN: 'AND' esperado entre os limites"
                            Return "ERRO"
                        End If
                        P.Append(" AND ")
                        P.Append(Pr)
                        P.Append("<=")
                        Token = UString.GetNextToken(SQL, Item, -1)
                        P.Append(Token)
                    Else
                        P.Append(Token)
                        P.Append(" ")
                    End If
                Else
                    P.Append(Token)
                End If
                Pr = Token
                Token = UString.GetNextToken(SQL, Item, -1)
            End If
        End While
        Me.Where = P.ToString
        If Me.Where = "" Then
            Me.mvarErrorMessage = "Lista de critérios esperado."
            Return "ERRO"
        End If
        Return Token
    End Function

    ''' <summary>
    ''' Requires BY, then takes every remaining token except commas as an ORDER BY column, in order,
    ''' so nothing else may follow.
    ''' </summary>
    Private Function ParseORDERBY() As Boolean
        Dim Token As String

        Token = UString.GetNextToken(SQL)
        If Token <> "BY" Then
            Me.mvarErrorMessage = "'BY' esperado"
            Return False
        End If

        Me.OrderBy = New ArrayList
        Do
            Token = UString.GetNextToken(SQL)
            If Token = "," Then Token = UString.GetNextToken(SQL)
            If Token <> "" Then Me.OrderBy.Add(Token.ToUpper)
        Loop While Token <> ""
        Return True
    End Function

    ''' <summary>
    ''' Follows the same pattern as ParseORDERBY, filling GroupBy with the GROUP BY columns.
    ''' </summary>
    Private Function ParseGROUPBY() As Boolean
        Dim Token As String

        Token = UString.GetNextToken(SQL)
        If Token <> "BY" Then
            Me.mvarErrorMessage = "'BY' esperado (GROUP BY)"
            Return False
        End If

        Me.GroupBy = New ArrayList
        Do
            Token = UString.GetNextToken(SQL)
            If Token = "," Then Token = UString.GetNextToken(SQL)
            If Token <> "" Then Me.GroupBy.Add(Token)
        Loop While Token <> ""
        Return True
    End Function

    ''' <summary>
    ''' Parses one or more '[LEFT|RIGHT] [INNER|OUTER] JOIN table ON a = b' clauses until WHERE,
    ''' ORDER, GROUP or the end. Missing words default to LEFT and INNER. The table is added to
    ''' ListTables and the clause to Join. The kind words are only recorded, and ExecutaJoin handles
    ''' every join the same way.
    ''' </summary>
    Private Function ParseJOIN(ByVal Token As String) As String
        Dim Exp As StringBuilder

        While Token <> "ORDER" And Token <> "GROUP" And Token <> "WHERE" And Token <> ""
            Exp = New StringBuilder
            If Token = "LEFT" Or Token = "RIGHT" Then
                Exp.Append(Token & " ")
                Token = UString.GetNextToken(SQL)
            Else
                Exp.Append("LEFT ")
            End If
            If Token = "INNER" Or Token = "OUTER" Then
                Exp.Append(Token & " ")
                Token = UString.GetNextToken(SQL)
            Else
                Exp.Append("INNER ")
            End If
            ' This token, expected to be JOIN, is skipped without being checked; the token after
            ' it is the table name.
            Token = UString.GetNextToken(SQL)
            If Token = "ON" Then
                Me.mvarErrorMessage = "JOIN: Nome da tabela esperado após 'JOIN'."
                Return "ERRO"
            End If

            Exp.Append("|" & Token)
            Me.ListTables.Add(Token)
            Token = UString.GetNextToken(SQL)
            If Token <> "ON" Then
                Me.mvarErrorMessage = "JOIN: 'ON' esperado."
                Return "ERRO"
            End If
            Token = UString.GetNextToken(SQL)
            Exp.Append("|" & Token)
            Token = UString.GetNextToken(SQL)
            If Token <> "=" Then
                Me.mvarErrorMessage = "JOIN INVÁLIDO: '[INNER|OUTER] JOIN <Tabela> ON <Tabela1.Campo> = <Tabela2.Campo>' esperado."
                Return "ERRO"
            End If
            Token = UString.GetNextToken(SQL)
            Exp.Append("|" & Token)

            ' Pegou uma expressão completa!
            Me.Join.Add(Exp.ToString)
            Token = UString.GetNextToken(SQL)
        End While

        If Join.Count = 0 Then
            Me.mvarErrorMessage = "JOIN INVÁLIDO: '[INNER|OUTER] JOIN <Tabela> ON <Tabela1.Campo> = <Tabela2.Campo>' esperado."
            Return "ERRO"
        End If
        Return Token
    End Function

    ''' <summary>
    ''' Runs a subquery on a new BtrvQuery that shares this catalog. It returns the first column of
    ''' every row joined with commas, or an empty string when there are no rows. Dados holds at most
    ''' 101 values.
    ''' </summary>
    Private Function ExecutaSelectRecursiva(ByVal Query As String) As String
        Dim Bt As BtrvQuery, V(50) As Object, I As Integer, Dados() As String

        Bt = New BtrvQuery()
        Dados = New String(100) {}
        Bt.TableInfo = Me.TableInfo
        Bt.ExecuteSQL(Query)
        I = 0
        While Bt.GetNextRow(V)
            Dados(I) = V(0).ToString
            I += 1
        End While
        Bt.Dispose()
        If I > 0 Then
            ReDim Preserve Dados(I - 1)
            Return String.Join(",", Dados)
        End If
        Return ""
    End Function


    ''' <summary>
    ''' Fills Row with the next result and returns True, or returns False when no rows remain. For
    ''' UPDATE, DELETE and INSERT, each call changes one record. Row must be large enough for the
    ''' column count, because the routines write by position.
    ''' </summary>
    Function GetNextRow(ByRef Row() As Object) As Boolean
        Try
            Select Case Me.TipoSQL
                Case eTipoSQL.eSelectSimples
                    Return ExecutaSelectSimples(Row)
                Case eTipoSQL.eSelectJoin
                    Return ExecutaJoin(Row)
                Case eTipoSQL.eSelectFuncaoAgregada
                    Return ExecutaSelectFuncaoAgregada(Row)
                Case eTipoSQL.eInsert
                    Return ExecutaINSERT(Row)
                Case eTipoSQL.eUpdate
                    Return ExecutaUpdate(Row)
                Case eTipoSQL.eDelete
                    Return ExecutaDelete(Row)
            End Select
            Return False
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Reads the next matching record of the main table. Plain fields are copied by field index,
    ''' and calculated ones are evaluated by the Solver against that record. With TOP n, the (n+1)th
    ''' match returns False, so TOP 2 yields exactly two rows.
    ''' </summary>
    Private Function ExecutaSelectSimples(ByVal Row() As Object) As Boolean
        Dim I As Integer
        If Me.NextRow(Me.MainTable, Me.MainTableIndex) Then
            Me.mvarRowsAffected += 1
            If Me.MostrarTodosCampos Then
                Me.MainTable.GetFieldValues(Row)
            Else
                For I = 0 To Me.ListFields.Count - 1
                    If Not Me.ListFields.Item(I).IsCalculated Then
                        Row(I) = Me.MainTable.FieldValue(Me.ListFields.Item(I).FieldIndex)
                    Else
                        If Me.ListFields.Item(I).Parameter = "" Then
                            Row(I) = Me.EvalWhere.Eval(Me.ListFields.Item(I).FieldName)
                        Else
                            Row(I) = Me.EvalWhere.Eval(Me.ListFields.Item(I).FieldName & "(" & Me.ListFields.Item(I).Parameter & ")")
                        End If
                    End If
                Next
            End If
            If MaxRecordsToReturn = 0 OrElse Me.mvarRowsAffected <= MaxRecordsToReturn Then
                Return True
            Else
                Return False
            End If
        End If
        Return False
    End Function


    ''' <summary>
    ''' For each main-table row that passes the criteria, every joined table is sought by key with
    ''' the main row's value. No match clears that table's buffer but keeps the row; a match that
    ''' fails the criteria for that table skips the row. Field reads that throw give Nothing.
    ''' </summary>
    Private Function ExecutaJoin(ByVal Row() As Object) As Boolean
        Dim I, J, K, F As Integer, Encontrado As Integer
        Dim Btrv As IBtrvTable

        While Me.NextRow(Me.MainTable, Me.MainTableIndex)
            ' Joins!
            ' Verifica se todas expressões de Join é verdadeira!
            For I = 0 To Me.Join.Count - 1
                Btrv = Me.Tables.Item(Me.VetJoin(I).Exp1TableIndex)
                If Not Btrv.IsOpen Then Btrv.Open("", BtrvTable.eOpenMode.Normal)
                Btrv.IndexNumber = Me.VetJoin(I).Exp1KeyIndex
                ' A result of 0 from Seek is treated as a match; the seek uses the key recorded as
                ' Exp1KeyIndex.
                Encontrado = Btrv.Seek("=", New Object() {Me.MainTable.FieldValue(Me.VetJoin(I).Exp2FieldIndex)})
                If Encontrado <> 0 Then
                    Btrv.Clear()
                ElseIf Not Me.RowIsValid(Me.VetJoin(I).Exp1TableIndex) Then
                    Continue While
                End If
            Next
            Me.mvarRowsAffected += 1
            If Me.MostrarTodosCampos Then
                ' Todos lidos... (* + *.campos...)
                J = 0
                ' With '*', the fields of every listed table are copied in list order, and copying
                ' stops once Row is full.
                For K = 0 To Me.ListTables.Count - 1
                    F = Me.Tables.Find(Me.ListTables.Item(K))
                    For I = 0 To Me.Tables.Item(F).FieldCount - 1
                        If J > Row.Length - 1 Then Exit For
                        Try
                            Row(J) = Me.Tables.Item(F).FieldValue(I)
                        Catch
                            Row(J) = Nothing
                        End Try
                        J += 1
                    Next
                Next
            Else
                ' Lê os campos escolhidos!
                For I = 0 To Me.ListFields.Count - 1
                    If Not Me.ListFields.Item(I).IsCalculated Then
                        Try
                            Row(I) = Me.Tables.Item(Me.ListFields.Item(I).TableIndex).FieldValue(Me.ListFields.Item(I).FieldIndex)
                        Catch
                            Row(I) = Nothing
                        End Try
                    Else
                        If Me.ListFields.Item(I).Parameter = "" Then
                            Row(I) = Me.EvalWhere.Eval(Me.ListFields.Item(I).FieldName)
                        Else
                            Row(I) = Me.EvalWhere.Eval(Me.ListFields.Item(I).FieldName & "(" & Me.ListFields.Item(I).Parameter & ")")
                        End If
                    End If
                Next
            End If
            If MaxRecordsToReturn = 0 OrElse Me.mvarRowsAffected <= MaxRecordsToReturn Then
                Return True
            Else
                Return False
            End If
        End While
        Return False
    End Function

    ''' <summary>
    ''' Scans all matching records in one call and returns a single row of results. COUNT gives the
    ''' number of rows, and MAX, MIN, SUM and AVG accumulate the parameter field as Double. With no
    ''' matching rows, MAX gives Double.MinValue, MIN gives Double.MaxValue, and AVG divides 0 by 0,
    ''' which gives NaN.
    ''' </summary>
    Private Function ExecutaSelectFuncaoAgregada(ByVal Row() As Object) As Boolean
        Static Sa As Boolean = False
        Dim I As Integer
        Dim Btrv As IBtrvTable
        Dim MaxValue(), MinValue(), Soma() As Double

        ' Sa is a Static local, kept for each instance between calls, so the call after a result
        ' returns False and a caller's loop ends after one row. NewQuery, set by ExecuteSQL, lets
        ' a fresh run proceed even if Sa is still set.
        If Sa AndAlso Not Me.NewQuery Then Sa = False : Return False

        ReDim MaxValue(Me.ListFields.Count - 1)
        ReDim MinValue(Me.ListFields.Count - 1)
        ReDim Soma(Me.ListFields.Count - 1)

        Btrv = Me.Tables.Item(Me.ListTables.Item(0))

        For I = 0 To Me.ListFields.Count - 1
            MaxValue(I) = Double.MinValue
            MinValue(I) = Double.MaxValue
        Next
        Me.vCOUNT = 0
        Dim FAgregada As String
        Dim J As Integer

        While Me.NextRow(Btrv, Me.MainTableIndex)
            Me.vCOUNT += 1
            Me.mvarRowsAffected += 1
            For I = 0 To Me.ListFields.Count - 1
                FAgregada = Me.ListFields(I).FieldName
                Select Case FAgregada
                    Case "MAX"
                        If Btrv.FieldValue(Me.ListFields.Item(I).Parameter) > MaxValue(I) Then
                            MaxValue(I) = Btrv.FieldValue(Me.ListFields.Item(I).Parameter)
                        End If
                    Case "MIN"
                        If Btrv.FieldValue(Me.ListFields.Item(I).Parameter) < MinValue(I) Then
                            MinValue(I) = Btrv.FieldValue(Me.ListFields.Item(I).Parameter)
                        End If
                    Case "AVG"
                        Soma(I) += Btrv.FieldValue(Me.ListFields.Item(I).Parameter)
                    Case "SUM"
                        Soma(I) += Btrv.FieldValue(Me.ListFields.Item(I).Parameter)
                End Select
            Next
        End While

        ' Prepara a linha de resultados!
        For I = 0 To Me.ListFields.Count - 1
            FAgregada = Me.ListFields.Item(I).FieldName
            J = FAgregada.IndexOf("(")
            If J <> -1 Then FAgregada = FAgregada.Substring(0, J)

            Select Case FAgregada
                Case "COUNT"
                    Row(I) = Me.vCOUNT
                Case "MAX"
                    Row(I) = MaxValue(I)
                Case "MIN"
                    Row(I) = MinValue(I)
                Case "AVG"
                    Row(I) = Soma(I) / Me.vCOUNT
                Case "SUM"
                    Row(I) = Soma(I)
            End Select
        Next

        Sa = True
        Return True
    End Function

    ''' <summary>
    ''' Deletes the current matching record. RowsAffected counts only deletes that return 0, but
    ''' True is returned either way so that the caller keeps going.
    ''' </summary>
    Private Function ExecutaDelete(ByVal Row() As Object) As Boolean
        Dim Bt As IBtrvTable = Me.Tables.Item(Me.ListTables.Item(0))

        If Me.NextRow(Bt, Me.MainTableIndex) Then
            If Bt.Delete = 0 Then
                Me.mvarRowsAffected += 1
            End If
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' For the next matching record, computes each assignment and writes it into the record before
    ''' updating it: the literal, the current value for DEFAULT, or the Solver's result. Row
    ''' receives the assigned values in item order, and RowsAffected counts only updates that return
    ''' 0.
    ''' </summary>
    Private Function ExecutaUpdate(ByVal Row() As Object) As Boolean
        Dim Bt As IBtrvTable = Me.Tables.Item(Me.ListTables.Item(0))

        If Me.NextRow(Bt, Me.MainTableIndex) Then
            For I As Integer = 0 To Me.NItensUpdate - 1
                If Me.VetUpdate(I).ExpressaoConstante Then
                    If Me.VetUpdate(I).Exp <> "DEFAULT" Then
                        Row(I) = Me.VetUpdate(I).Exp
                    Else
                        Row(I) = Bt.FieldValue(Me.VetUpdate(I).FieldIndex)
                    End If
                Else
                    Row(I) = Me.EvalWhere.Eval(Me.VetUpdate(I).Exp)
                End If
                Bt.FieldValue(Me.VetUpdate(I).FieldIndex) = Row(I)
            Next
            If Bt.Update = 0 Then Me.mvarRowsAffected += 1
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' On the first call, inserts one record built from the assignments and returns the stored
    ''' values in Row. The per-instance Static flag makes the next call return False. A failed
    ''' insert puts the error code in ErrorMessage and returns False without setting the flag.
    ''' </summary>
    Private Function ExecutaINSERT(ByVal Row() As Object) As Boolean
        Static Sa As Boolean = False
        Dim I, J As Integer
        Dim Btrv As IBtrvTable

        If Sa Then Sa = False : Return False

        Btrv = Me.Tables.Item(Me.ListTables.Item(0))
        If Not Btrv.IsOpen Then Btrv.Open("", BtrvTable.eOpenMode.Normal)
        For I = 0 To Me.NItensUpdate - 1
            If Me.VetUpdate(I).ExpressaoConstante Then
                Btrv.FieldValue(Me.VetUpdate(I).FieldIndex) = Me.VetUpdate(I).Exp
            Else
                Btrv.FieldValue(Me.VetUpdate(I).FieldIndex) = Me.EvalWhere.Eval(Me.VetUpdate(I).Exp)
            End If
        Next

        If Btrv.Insert = 0 Then
            For J = 0 To Me.NItensUpdate - 1
                Row(J) = Btrv.FieldValue(Me.VetUpdate(J).FieldIndex)
            Next
            Me.mvarRowsAffected = 1
        Else
            Me.mvarRowsAffected = 0
            Me.mvarErrorMessage = "INSERT: erro #" & Btrv.LastError.ToString & " ao inserir registro"
            Return False
        End If

        Sa = True
        Return (Me.mvarRowsAffected > 0)
    End Function


    ''' <summary>
    ''' Moves Btrv to the next record that passes RowIsValid for TableIndex. A closed table is
    ''' opened and moved to its first record, a new query also starts from the first record, and
    ''' otherwise the cursor moves next. It returns True only when a matching record is current with
    ''' status 0, and every record read adds to RowsReaded.
    ''' </summary>
    Private Function NextRow(ByVal Btrv As IBtrvTable, ByVal TableIndex As Integer) As Boolean
        ' Se a tabela já estiver aberta e for uma nova QUERY, então não tem que abrir a
        ' Tabela novamente!
        If Not Btrv.IsOpen Then
            Me.St = Btrv.Open("", BtrvTable.eOpenMode.Normal)
            If Me.St = 0 Then Me.St = Btrv.MoveFirst()
            Me.NewQuery = False
        Else
            If Me.NewQuery Then
                Me.St = Btrv.MoveFirst()
                Me.NewQuery = False
            Else
                Me.St = Btrv.MoveNext()
            End If
        End If
        Me.mvarRowsReaded += 1

        ' Atencao As consecutivas leituras!
        While Me.St = 0 AndAlso Not Btrv.EOF
            If Not Me.RowIsValid(TableIndex) Then
                Me.St = Btrv.MoveNext()
                Me.mvarRowsReaded += 1
            Else
                Exit While
            End If
        End While
        Return Not Btrv.EOF And Me.St = 0
    End Function

    Private Function RowIsValid(ByVal TableIndex As Integer) As Boolean
        ' With no criteria, every record passes.
        If Me.NCriterios = 0 Then
            Return True
        End If
        Return Me.AvaliaExpressaoLogica(TableIndex)
    End Function

    ''' <summary>
    ''' Evaluates the criteria from left to right, combining each result with the running one
    ''' through the previous criterion's AND or OR. There is no precedence, so A OR B AND C means (A
    ''' OR B) AND C. Criteria on other tables are skipped and leave the running result unchanged, so
    ''' the main scan and each joined table filter only on their own fields.
    ''' </summary>
    Private Function AvaliaExpressaoLogica(ByVal TableIndex As Integer) As Boolean
        Me.RespAnterior = True
        For Me.I = 0 To Me.NCriterios - 1
            If Me.VetCriterios(Me.I).Exp1TableIndex <> TableIndex Then
                Me.Resp = True
            Else
                If Me.VetCriterios(Me.I).IsFieldExp1 Then
                    ' A field is compared with the constant text using VB's late-bound comparison.
                    ' IN checks whether the value is a key of ListaValores, and LIKE uses VB Like
                    ' patterns such as '*' and '?'.
                    If Me.VetCriterios(Me.I).IsConstantExp2 Then
                        Select Case Me.VetCriterios(Me.I).Op
                            Case Operadores.opIgual
                                Me.Resp = Me.Tables.Item(Me.VetCriterios(Me.I).Exp1TableIndex).FieldValue(Me.VetCriterios(Me.I).Exp1FieldIndex) = Me.VetCriterios(Me.I).Exp2
                            Case Operadores.opMenor
                                Me.Resp = Me.Tables.Item(Me.VetCriterios(Me.I).Exp1TableIndex).FieldValue(Me.VetCriterios(Me.I).Exp1FieldIndex) < Me.VetCriterios(Me.I).Exp2
                            Case Operadores.opMenorIgual
                                Me.Resp = Me.Tables.Item(Me.VetCriterios(Me.I).Exp1TableIndex).FieldValue(Me.VetCriterios(Me.I).Exp1FieldIndex) <= Me.VetCriterios(Me.I).Exp2
                            Case Operadores.opMaior
                                Me.Resp = Me.Tables.Item(Me.VetCriterios(Me.I).Exp1TableIndex).FieldValue(Me.VetCriterios(Me.I).Exp1FieldIndex) > Me.VetCriterios(Me.I).Exp2
                            Case Operadores.opMaiorIgual
                                Me.Resp = Me.Tables.Item(Me.VetCriterios(Me.I).Exp1TableIndex).FieldValue(Me.VetCriterios(Me.I).Exp1FieldIndex) >= Me.VetCriterios(Me.I).Exp2
                            Case Operadores.opDiferente
                                Me.Resp = Me.Tables.Item(Me.VetCriterios(Me.I).Exp1TableIndex).FieldValue(Me.VetCriterios(Me.I).Exp1FieldIndex) <> Me.VetCriterios(Me.I).Exp2
                            Case Operadores.opLike
                                Me.Resp = Me.Tables.Item(Me.VetCriterios(Me.I).Exp1TableIndex).FieldValue(Me.VetCriterios(Me.I).Exp1FieldIndex) Like Me.VetCriterios(Me.I).Exp2
                            Case Operadores.opIn
                                Me.Resp = Me.VetCriterios(Me.I).ListaValores.ContainsKey(Me.Tables.Item(Me.VetCriterios(Me.I).Exp1TableIndex).FieldValue(Me.VetCriterios(Me.I).Exp1FieldIndex))
                        End Select
                    Else
                        Select Case Me.VetCriterios(Me.I).Op
                            Case Operadores.opIgual
                                Me.Resp = Me.Tables.Item(Me.VetCriterios(Me.I).Exp1TableIndex).FieldValue(Me.VetCriterios(Me.I).Exp1FieldIndex) = Me.EvalWhere.Eval(Me.VetCriterios(Me.I).Exp2)
                            Case Operadores.opMenor
                                Me.Resp = Me.Tables.Item(Me.VetCriterios(Me.I).Exp1TableIndex).FieldValue(Me.VetCriterios(Me.I).Exp1FieldIndex) < Me.EvalWhere.Eval(Me.VetCriterios(Me.I).Exp2)
                            Case Operadores.opMenorIgual
                                Me.Resp = Me.Tables.Item(Me.VetCriterios(Me.I).Exp1TableIndex).FieldValue(Me.VetCriterios(Me.I).Exp1FieldIndex) <= Me.EvalWhere.Eval(Me.VetCriterios(Me.I).Exp2)
                            Case Operadores.opMaior
                                Me.Resp = Me.Tables.Item(Me.VetCriterios(Me.I).Exp1TableIndex).FieldValue(Me.VetCriterios(Me.I).Exp1FieldIndex) > Me.EvalWhere.Eval(Me.VetCriterios(Me.I).Exp2)
                            Case Operadores.opMaiorIgual
                                Me.Resp = Me.Tables.Item(Me.VetCriterios(Me.I).Exp1TableIndex).FieldValue(Me.VetCriterios(Me.I).Exp1FieldIndex) >= Me.EvalWhere.Eval(Me.VetCriterios(Me.I).Exp2)
                            Case Operadores.opDiferente
                                Me.Resp = Me.Tables.Item(Me.VetCriterios(Me.I).Exp1TableIndex).FieldValue(Me.VetCriterios(Me.I).Exp1FieldIndex) <> Me.EvalWhere.Eval(Me.VetCriterios(Me.I).Exp2)
                            Case Operadores.opLike
                                Me.Resp = Me.Tables.Item(Me.VetCriterios(Me.I).Exp1TableIndex).FieldValue(Me.VetCriterios(Me.I).Exp1FieldIndex) Like Me.EvalWhere.Eval(Me.VetCriterios(Me.I).Exp2)
                        End Select
                    End If
                Else
                    ' When the left side is not a field, the Solver evaluates both sides by their
                    ' text.
                    Select Case Me.VetCriterios(Me.I).Op
                        Case Operadores.opIgual
                            Me.Resp = Me.EvalWhere.Eval(Me.VetCriterios(Me.I).Exp1) = Me.EvalWhere.Eval(Me.VetCriterios(Me.I).Exp2)
                        Case Operadores.opMenor
                            Me.Resp = Me.EvalWhere.Eval(Me.VetCriterios(Me.I).Exp1) < Me.EvalWhere.Eval(Me.VetCriterios(Me.I).Exp2)
                        Case Operadores.opMenorIgual
                            Me.Resp = Me.EvalWhere.Eval(Me.VetCriterios(Me.I).Exp1) <= Me.EvalWhere.Eval(Me.VetCriterios(Me.I).Exp2)
                        Case Operadores.opMaior
                            Me.Resp = Me.EvalWhere.Eval(Me.VetCriterios(Me.I).Exp1) > Me.EvalWhere.Eval(Me.VetCriterios(Me.I).Exp2)
                        Case Operadores.opMaiorIgual
                            Me.Resp = Me.EvalWhere.Eval(Me.VetCriterios(Me.I).Exp1) >= Me.EvalWhere.Eval(Me.VetCriterios(Me.I).Exp2)
                        Case Operadores.opDiferente
                            Me.Resp = Me.EvalWhere.Eval(Me.VetCriterios(Me.I).Exp1) <> Me.EvalWhere.Eval(Me.VetCriterios(Me.I).Exp2)
                        Case Operadores.opLike
                            Me.Resp = Me.EvalWhere.Eval(Me.VetCriterios(Me.I).Exp1) Like Me.EvalWhere.Eval(Me.VetCriterios(Me.I).Exp2)
                    End Select
                End If
                ' The first criterion sets the running result directly, and each later one is
                ' combined with it.
                If Me.I > 0 Then
                    Select Case Me.VetCriterios(Me.I - 1).BooleanOp
                        Case OpBooleanos.opAnd
                            Me.Resp = Me.RespAnterior And Me.Resp
                        Case OpBooleanos.opOr
                            Me.Resp = Me.RespAnterior Or Me.Resp
                    End Select
                End If
                Me.RespAnterior = Me.Resp
            End If
        Next
        Return Me.RespAnterior
    End Function

    ''' <summary>
    ''' Closes every table and ignores an error from any one of them, so the rest still close.
    ''' NextRow reopens a closed table, so the statement can be read again.
    ''' </summary>
    Sub Close()
        Dim I As Integer

        If Not Me.Tables Is Nothing Then
            For I = 0 To Me.Tables.Count - 1
                Try
                    If Not Me.Tables.Item(I) Is Nothing Then Me.Tables.Item(I).Close()
                Catch
                End Try
            Next
        End If
    End Sub


    ''' <summary>
    ''' Disposes every table, ignoring individual failures, then clears the field, table, GROUP BY
    ''' and ORDER BY lists; the lists are cleared only when Tables exists.
    ''' </summary>
    Sub Dispose() Implements IDisposable.Dispose
        Dim I As Integer

        If Me.Tables IsNot Nothing Then
            For I = 0 To Me.Tables.Count - 1
                Try
                    If Not Me.Tables.Item(I) Is Nothing Then Me.Tables.Item(I).Dispose()
                Catch
                End Try
            Next
            If Me.ListFields IsNot Nothing Then Me.ListFields.Clear()
            If Not Me.ListTables Is Nothing Then Me.ListTables.Clear()
            If Not Me.GroupBy Is Nothing Then Me.GroupBy.Clear()
            If Not Me.OrderBy Is Nothing Then Me.OrderBy.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Supplies values to the Solver. NAME(args) runs the string functions below on evaluated
    ''' arguments, and bare names give parts of the current date and time. TABLE.FIELD reads that
    ''' table's current record. Any other name is looked up as a field of the first listed table
    ''' that has it; failing that, the name itself is returned as text.
    ''' </summary>
    Private Sub EvalWhere_Variable(ByVal Variavel As String, ByRef Valor As Object) Handles EvalWhere.Variable
        Dim X, I As Integer
        Dim P1, Exp, Temp As String
        Dim Itens(), P() As String

        If Variavel.IndexOf("(") > 0 Then
            X = Variavel.IndexOf("(")
            ' Only the text up to the first ')' is taken as arguments, so an argument cannot
            ' contain parentheses of its own.
            P1 = Variavel.Substring(X + 1, Variavel.IndexOf(")") - X - 1)
            Exp = Variavel.Substring(0, X)

            Select Case Exp
                Case "SUBSTRING"
                    Itens = P1.Split(","c)
                    Temp = CStr(EvalWhere.Eval(Itens(0)))
                    If Temp.TrimEnd <> "" Then
                        ' SUBSTRING(x, start, length) counts from 1, so SUBSTRING(NOME,2,3) on
                        ' 'MARIA' gives 'ARI'. A value that is all blanks leaves Valor unset.
                        Valor = Temp.Substring(CInt(Itens(1)) - 1, CInt(Itens(2)))
                    End If
                Case "LCASE"
                    Valor = CStr(EvalWhere.Eval(P1)).ToLower
                Case "UCASE"
                    Valor = CStr(EvalWhere.Eval(P1)).ToUpper
                Case "ULCASE"
                    Valor = UString.ULCase(CStr(EvalWhere.Eval(P1)))
                Case "LTRIM"
                    Valor = CStr(EvalWhere.Eval(P1)).TrimStart
                Case "RTRIM"
                    Valor = CStr(EvalWhere.Eval(P1)).TrimEnd
                Case "TRIM"
                    Valor = CStr(EvalWhere.Eval(P1)).Trim
                Case "FORMAT"
                    Itens = P1.Split(","c)
                    ' FORMAT(x, 'mask') applies VB Format with the quotes removed from the mask; a
                    ' comma inside the mask would split it.
                    Valor = Format(EvalWhere.Eval(Itens(0)), Itens(1).Trim().Replace("'", ""))
                Case "LENGTH"
                    Valor = CStr(EvalWhere.Eval(P1)).Length
                Case "LEFT"
                    P = P1.Split(","c)
                    Valor = CStr(EvalWhere.Eval(P(0))).Substring(0, CInt(P(1)))
                Case "RIGHT"
                    P = P1.Split(","c)
                    Temp = CStr(EvalWhere.Eval(P(0)))
                    ' RIGHT('ABCDE',2) gives 'DE', taking Substring(5 - 2).
                    Valor = Temp.Substring(Temp.Length - CInt(P(1)))
                ' CInt rounds half to even, so 2.7 gives 3 and 2.5 gives 2.
                Case "TRUNCATE"
                    ' Trunca parte char de um valor
                    Valor = CInt(EvalWhere.Eval(P1))
            End Select

        Else
            ' DAYOFWEEK gives the DayOfWeek value, with Sunday as 0. HOUR, MINUTE and SECOND are
            ' answered here but are not in InternalFunctions.
            Select Case Variavel
                Case "CURDATE"
                    Valor = Today.ToShortDateString
                Case "CURTIME"
                    Valor = TimeString
                Case "DAYOFMONTH"
                    Valor = Date.Today.Day
                Case "DAYOFWEEK"
                    Valor = Date.Today.DayOfWeek
                Case "HOUR"
                    Valor = Date.Now.Hour
                Case "MINUTE"
                    Valor = Date.Now.Minute
                Case "MONTH"
                    Valor = Date.Today.Month
                Case "SECOND"
                    Valor = Date.Now.Second
                Case "YEAR"
                    Valor = Date.Today.Year

                Case Else
                    ' Expressão... verifica se tem a sintaxe NOME_TABELA.NOME_CAMPO
                    P = Variavel.Split("."c)
                    If P.Length > 1 Then
                        ' P(0) is used exactly as written, so an alias resolves only if Execute
                        ' registered it in Tables.
                        Valor = Tables.Item(P(0)).FieldValue(P(1))
                    Else
                        For I = 0 To Me.ListTables.Count - 1
                            If Tables.Item(Me.ListTables.Item(I).ToString).IsField(Variavel) Then
                                Valor = Me.Tables.Item(Me.ListTables.Item(I).ToString).FieldValue(Variavel)
                                Exit Sub
                            End If
                        Next
                        Valor = Variavel
                    End If
            End Select
        End If
    End Sub

    Friend Class SQLField
        Public FieldName, TableName, Caption As String
        Public FieldIndex, TableIndex As Integer
        Public IsCalculated As Boolean
        Public FieldType As Type
        Public BtrieveFieldType As TBtrieveFieldType
        Public FieldSize As Integer
        Public Parameter As String
    End Class

    Friend Class SQLFieldCollection
        Private Fields As New ArrayList()

        Sub Clear()
            Fields.Clear()
        End Sub

        Default Property Item(ByVal Key As Object) As SQLField
            Get
                ' Key is compared late-bound, so an index of -1 or one past the end returns
                ' Nothing instead of throwing.
                If Key <> -1 AndAlso Key < Fields.Count Then
                    Return DirectCast(Fields.Item(CInt(Key)), SQLField)
                End If
                Return Nothing
            End Get

            Set(ByVal value As SQLField)
                Fields.Item(CInt(Key)) = value
            End Set
        End Property

        ReadOnly Property Count() As Integer
            Get
                Return Fields.Count
            End Get
        End Property

        Function Add(ByVal FieldName As String) As Integer
            Dim F As SQLField
            F = New SQLField
            F.FieldName = FieldName
            Fields.Add(F)
            Return Fields.Count - 1
        End Function

        Function Add(ByVal Field As SQLField) As Integer
            Fields.Add(Field)
            Return Fields.Count - 1
        End Function

        Sub Add(ByVal FieldName As String, ByVal TableName As String, ByVal FieldIndex As Integer, ByVal TableIndex As Integer, ByVal IsCalculated As Boolean, ByVal FieldType As Type, ByVal Parameter As String)
            Dim F As SQLField
            F = New SQLField
            F.FieldName = FieldName
            F.TableName = TableName
            F.FieldIndex = FieldIndex
            F.TableIndex = TableIndex
            F.IsCalculated = IsCalculated
            F.FieldType = FieldType
            F.Parameter = Parameter
            Fields.Add(F)
        End Sub

        ''' <summary>
        ''' Returns the position of the first item whose FieldName equals Name exactly, or -1;
        ''' captions are not searched.
        ''' </summary>
        Function Find(ByVal Name As String) As Integer
            Dim I As Integer
            For I = 0 To Fields.Count - 1
                If DirectCast(Me.Fields.Item(I), SQLField).FieldName = Name Then
                    Return I
                End If
            Next
            Return -1
        End Function
    End Class
End Class
