' Runs a small SQL dialect (SELECT with TOP, aliases, JOIN, WHERE, ORDER BY and aggregates, plus
' INSERT, UPDATE and DELETE) against IBtrvTable tables registered by name. ExecuteSQL upper-cases
' the text outside quotes. The Parse* functions split it into shared fields, and Execute resolves
' the tables, runs the Prepara* checks, turns the WHERE into VetCriterios and may set key ranges.
' Nothing is read or written until GetNextRow, which dispatches on TipoSQL, handles one record per
' call and skips records that fail the WHERE. Fill, FillSchema, ExecuteScalar and ExecuteNonQuery
' call ExecuteSQL, then drain GetNextRow.
Imports System.Text
Imports ZenleTro

Public Class BtrvQuery
    Implements IDisposable
    ''' <summary>
    ''' Kind of statement being run. It is chosen at the end of Execute from FuncaoAgregada,
    ''' NItensUpdate, Delete and the table count, and GetNextRow dispatches on it to the matching
    ''' Executa* function.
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
    ''' Comparison read from a WHERE criterion by OtimizaCriterios, with OpStr keeping the operator
    ''' text beside it. ProcuraChaveQuery and OtimizaQuery choose key ranges from these values, and
    ''' AvaliaExpressaoLogica picks the comparison to run from them.
    ''' </summary>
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
    ''' One comparison of the parsed WHERE. Exp1 is the left operand and Exp2 the right one, with
    ''' outer quotes trimmed. When an operand is a field, its FieldIndex/TableIndex pair locates it.
    ''' BooleanOp holds the connector to the next criterion, so AvaliaExpressaoLogica reads it from
    ''' entry I - 1. ListaValores holds the IN values as keys.
    ''' </summary>
    Private Structure TCriterios
        Dim Exp1 As String
        Dim Exp1FieldIndex As Integer
        Dim Exp1TableIndex As Integer
        Dim IsFieldExp1 As Boolean
        Dim IsKeyExp1 As Boolean
        Dim IsCompositeKeyExp1 As Boolean
        Dim IsConstantExp1 As Boolean
        Dim Op As Operadores
        Dim OpStr As String
        Dim Exp2 As String
        Dim Exp2FieldIndex As Integer
        Dim Exp2TableIndex As Integer
        Dim IsFieldExp2 As Boolean
        Dim IsKeyExp2 As Boolean
        Dim IsConstantExp2 As Boolean
        Dim IsSubQueryExp2 As Boolean
        Dim BooleanOp As OpBooleanos
        Dim ListaValores As SortedList(Of String, String) ' Usado em cláusula IN ('A', 'B', 'C')
    End Structure

    ''' <summary>
    ''' One JOIN condition built by PreparaJoin. The Exp1 side belongs to the joined table and must
    ''' be one of its keys (Exp1KeyIndex), because ExecutaJoin seeks that table on it. The Exp2
    ''' field supplies the value to seek and is read from the main table's current record.
    ''' </summary>
    Private Structure TJoin
        Dim Exp1FieldIndex As Integer
        Dim Exp1TableIndex As Integer
        Dim Exp1KeyIndex As Integer
        Dim IsKeyExp1 As Boolean
        Dim Exp2FieldIndex As Integer
        Dim Exp2TableIndex As Integer
        Dim Exp2KeyIndex As Integer
        Dim IsKeyExp2 As Boolean
    End Structure

    ''' <summary>
    ''' One SET assignment of an UPDATE, or one value of an INSERT. Exp is the value text. With
    ''' ExpressaoConstante True the text is written as is; in an UPDATE, DEFAULT keeps the current
    ''' value. With it False the text is passed to EvalWhere.Eval for each record.
    ''' </summary>
    Private Structure TUpdate
        Dim FieldIndex As Integer
        Dim TableIndex As Integer
        Dim FieldName As String
        Dim Exp As String
        Dim ExpressaoConstante As Boolean
    End Structure

    Public DatesAsDateType As Boolean

    ''' <summary>
    ''' Select list. PreparaSelect replaces it with a new collection when "*" or "TABLE.*" is
    ''' expanded, and fills in each entry's table, index, type and size. ExecuteSQL clears it when
    ''' the statement text changes.
    ''' </summary>
    Friend ListFields As New SQLFieldCollection
    ''' <summary>
    ''' Table names in statement order: the FROM list first, then JOIN tables, so index 0 is the
    ''' main table. ParseSELECT stores an aliased entry as "ALIAS=TABLE", and Execute rewrites it to
    ''' the alias.
    ''' </summary>
    Friend ListTables As New List(Of String)
    ''' <summary>
    ''' Table objects by name or position. The TableIndex values in ListFields and VetJoin come from
    ''' Tables.Find, so they are positions in this collection, which can differ from positions in
    ''' ListTables.
    ''' </summary>
    Public Tables As New SQLTableCollection

    ''' <summary>
    ''' Aggregate names. PreparaSelect compares the text before "(" with this list, so MAX(PRECO)
    ''' and COUNT(*) both match.
    ''' </summary>
    Private FA() As String = {"COUNT", "MAX", "MIN", "AVG", "SUM"}

    ''' <summary>
    ''' SQL holds the current upper-cased text and SQLProcessada the last text parsed successfully.
    ''' When they are equal, ExecuteSQL skips parsing and re-runs Execute on the stored state. Any
    ''' failure resets SQLProcessada to "", so the next call parses again.
    ''' </summary>
    Private SQL As String
    Private SQLProcessada As String
    '   Listas auxiliares
    Private ListAliasTables As New SortedList(Of String, String)
    ''' <summary>
    ''' WHERE text as rebuilt by ParseWHERE, with BETWEEN expanded and subqueries replaced by their
    ''' values. OtimizaCriterios turns it into VetCriterios.
    ''' </summary>
    Private Where As String
    ''' <summary>
    ''' One string per JOIN clause from ParseJOIN. Split on "|" it gives the join kind, the joined
    ''' table, the first ON operand and the second ON operand.
    ''' </summary>
    Private Join As New List(Of String)
    ''' <summary>
    ''' Upper-cased ORDER BY field names. A DESC in that clause sets OrderByDescending, which makes
    ''' NextRow walk the whole scan from last record to first.
    ''' </summary>
    Private OrderBy As ArrayList
    Private OrderByDescending As Boolean
    Private GroupBy As ArrayList
    ''' <summary>
    ''' Registry mapping a table name to its path and definition. It is created empty by the
    ''' constructor or taken from the connection, and AddDataBase replaces it. Execute adds the
    ''' entries answered by the GetTableDef event.
    ''' </summary>
    Private TableInfo As ListaBtrieveTableInfo

    ''' <summary>
    ''' True only when the select list starts with a bare "*". The Executa* functions then copy
    ''' whole records instead of reading ListFields one by one.
    ''' </summary>
    Private MostrarTodosCampos As Boolean

    ''' <summary>
    ''' Expression evaluator for calculated fields, UPDATE/INSERT expressions and criteria that are
    ''' not plain fields. It raises Variable for each name it meets, and EvalWhere_Variable handles
    ''' that event.
    ''' </summary>
    Private WithEvents EvalWhere As New Solver

    Private FuncaoAgregada As Boolean
    ''' <summary>
    ''' Matching-record count of the last aggregate scan, used for COUNT and as the divisor of AVG.
    ''' </summary>
    Private vCOUNT As Integer = 0
    ''' <summary>
    ''' Status of the last table call made by NextRow; 0 means success.
    ''' </summary>
    Dim St As Integer

    ''' <summary>
    ''' Criteria slots 0 to 20, so one WHERE holds at most 21 comparisons. NCriterios gives how many
    ''' are in use.
    ''' </summary>
    Private VetCriterios(20) As TCriterios
    Private NCriterios As Integer
    ''' <summary>
    ''' Join slots 0 to 10, for up to 11 joins. NJoins gives how many are in use.
    ''' </summary>
    Private VetJoin(10) As TJoin
    ''' <summary>
    ''' Assignment slots 0 to 200. This matches the 201-element buffers that ExecuteNonQuery and
    ''' Fill pass to GetNextRow for INSERT and UPDATE.
    ''' </summary>
    Private VetUpdate(200) As TUpdate
    Private NItensUpdate As Integer

    ''' <summary>
    ''' Statement markers. Update holds the SET text, Insert is "Ok" after a parsed INSERT, and
    ''' Delete holds the table name. A non-empty value selects the statement path in Execute,
    ''' ExecuteNonQuery and Fill.
    ''' </summary>
    Private Update As String
    Private Insert As String
    Private Delete As String
    Private NJoins As Integer

    ''' <summary>
    ''' Built-in function names mapped to their list position. PreparaSelect checks a bare field
    ''' name against these keys so that names such as CURDATE are marked as calculated.
    ''' </summary>
    Private InternalFunctions As New Hashtable

    ''' <summary>
    ''' Raised by Execute for a table that is not yet in TableInfo. The handler fills TablePath and
    ''' TableDef by reference. If TableDef is left as Nothing, the statement fails with a "table
    ''' does not exist" message.
    ''' </summary>
    Public Event GetTableDef(ByVal TableName As String, ByRef TablePath As String, ByRef TableDef As BtrvTableDef)

    ''' <summary>
    ''' Milliseconds from Environment.TickCount. ExecuteSQL stores its parse-and-prepare time here,
    ''' and Fill and FillSchema overwrite it with their own totals.
    ''' </summary>
    Private TempoSQL As Integer
    ''' <summary>
    ''' Set by ExecuteSQL and cleared by the first NextRow call, which then positions at the first
    ''' (or last) record instead of stepping. ExecutaSelectFuncaoAgregada also reads it to start a
    ''' fresh scan.
    ''' </summary>
    Dim NewQuery As Boolean

    Dim Resp As Boolean, RespAnterior As Boolean = False, I As Integer

    ''' <summary>
    ''' TOP limit; 0 means no limit.
    ''' </summary>
    Private MaxRecordsToReturn As Integer = 0
    Private TipoSQL As eTipoSQL = eTipoSQL.eSelectSimples

    ''' <summary>
    ''' The ListTables(0) table and its position in Tables, both set by Execute. The SELECT, DELETE
    ''' and UPDATE scans walk this table.
    ''' </summary>
    Private MainTable As IBtrvTable
    Private MainTableIndex As Integer

    Private mvarDataBaseName As String
    Private mvarHasRows As Boolean
    Private mvarErrorMessage As String
    Private mvarDataBase As String
    Private mvarOtimizeSQL As Boolean = True
    Private mvarRowsAffected As Integer
    Private mvarRowsReaded As Integer

    Private mvarConnection As BtrvConnection
    ''' <summary>
    ''' Registers 19 built-in function names and starts with an empty table registry. Tables must
    ''' then come from AddTable or AddDataBase, or through GetTableDef.
    ''' </summary>
    Public Sub New()
        Dim VetFunctions() As String = {"SUBSTRING", "LCASE", "UCASE", "ULCASE", "LTRIM", "RTRIM", "TRIM", "FORMAT", "LENGTH",
                                       "LEFT", "RIGHT", "TRUNCATE", "CURDATE", "CURTIME", "DAY", "MONTH", "YEAR",
                                       "DAYOFWEEK", "DAYOFMONTH"}

        For I As Integer = 0 To VetFunctions.Length - 1
            InternalFunctions.Add(VetFunctions(I), I)
        Next
        TableInfo = New ListaBtrieveTableInfo
    End Sub
    ''' <summary>
    ''' When a connection is given, its table registry is shared, so tables the connection already
    ''' knows need no AddTable here.
    ''' </summary>
    Public Sub New(ByVal Connection As BtrvConnection)
        Me.New()
        mvarConnection = Connection
        If mvarConnection IsNot Nothing Then
            TableInfo = mvarConnection.TableInfo
        Else
            TableInfo = New ListaBtrieveTableInfo
        End If
    End Sub

    Public Sub New(DataBaseName As String, Optional ByVal Connection As BtrvConnection = Nothing)
        Me.New(Connection)
        mvarDataBaseName = DataBaseName
    End Sub

    Public Sub New(DataBaseName As String, Query As String, Optional ByVal Connection As BtrvConnection = Nothing)
        Me.New(DataBaseName, Connection)
        SQL = Query
    End Sub

    Public Property DataBase() As String
        Get
            Return mvarDataBase
        End Get
        Set(value As String)
            ' Adds a trailing backslash when it is missing: "D:\DATA" becomes "D:\DATA\", and
            ' "D:\DATA\" stays as it is.
            mvarDataBase = IIf(value.EndsWith("\"), value, value & "\").ToString
        End Set
    End Property

    Public Property OtimizeSQL() As Boolean
        Get
            Return mvarOtimizeSQL
        End Get
        Set(value As Boolean)
            mvarOtimizeSQL = value
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return mvarErrorMessage
        End Get
    End Property

    ''' <summary>
    ''' Default property giving the size of the result field at that position. It is meaningful once
    ''' a statement has been prepared, since ParseSELECT and PreparaSelect fill ListFields. An index
    ''' outside the list makes ListFields return Nothing.
    ''' </summary>
    Default Public ReadOnly Property GetFieldSize(ByVal FieldIndex As Integer) As Integer
        Get
            Return ListFields(FieldIndex).FieldSize
        End Get
    End Property

    Public ReadOnly Property GetFieldName(ByVal FieldIndex As Integer) As String
        Get
            Return ListFields(FieldIndex).FieldName
        End Get
    End Property

    Public ReadOnly Property GetFieldType(ByVal FieldIndex As Integer) As Type
        Get
            Return ListFields(FieldIndex).FieldType
        End Get
    End Property

    ''' <summary>
    ''' Elapsed milliseconds of the last ExecuteSQL, Fill or FillSchema call, as stored in TempoSQL.
    ''' </summary>
    Public ReadOnly Property QueryTime() As Integer
        Get
            Return TempoSQL
        End Get
    End Property

    Public ReadOnly Property FieldCount() As Integer
        Get
            Return ListFields.Count
        End Get
    End Property

    Public ReadOnly Property RowsAffected() As Integer
        Get
            Return mvarRowsAffected
        End Get
    End Property

    ''' <summary>
    ''' Records positioned by NextRow. This includes those the WHERE rejects and the final move that
    ''' finds no record, so a scan that returns 3 records with nothing rejected reads 4.
    ''' </summary>
    Public ReadOnly Property RowsReaded() As Integer
        Get
            Return mvarRowsReaded
        End Get
    End Property




    ''' <summary>
    ''' Replaces the whole registry, so tables added earlier with AddTable are no longer seen by
    ''' this query.
    ''' </summary>
    Public Sub AddDataBase(DataBaseTableDefs As ListaBtrieveTableInfo)
        TableInfo = DataBaseTableDefs
    End Sub

    Public Sub AddTable(TableName As String, Path As String, TableDef As BtrvTableDef)
        ' Names are stored in upper case because ExecuteSQL upper-cases the statement. Table names
        ' in the SQL then match whatever case was passed here.
        TableInfo.Add(TableName.ToUpper, New BtrieveTableInfo(Path, TableDef))
    End Sub

    Public Sub AddTable(TableName As String, Path As String)
        TableInfo.Add(TableName.ToUpper, New BtrieveTableInfo(Path, Nothing))
    End Sub

    Public Sub AddMemoryTable(TableName As String, MemoryTable As CALROLIAMemoryTable)
        Me.Tables.Add(TableName, MemoryTable)
    End Sub

    Public Sub AddField(TableName As String, FieldName As String, FieldType As Type, FieldOffSet As Integer, FieldSize As Integer)
        TableName = TableName.ToUpper
        ' The table object is created on first use from its TableInfo entry. AddTable or
        ' AddDataBase must therefore register the name before any AddField or AddIndex call.
        If Tables(TableName) Is Nothing Then
            Tables.Add(TableName, New BtrvTable(TableInfo(TableName).ToString, Nothing))
        End If
        CType(Tables(TableName), BtrvTable).AddField(FieldName, FieldType, FieldOffSet, FieldSize)
    End Sub

    Public Sub AddField(TableName As String, FieldName As String, FieldType As Type, FieldOffSet As Integer)
        TableName = TableName.ToUpper
        If Tables(TableName) Is Nothing Then
            Tables.Add(TableName, New BtrvTable(TableInfo(TableName).Path, TableInfo(TableName).TableDef))
        End If
        CType(Tables(TableName), BtrvTable).AddField(FieldName, FieldType, FieldOffSet)
    End Sub

    Public Sub AddIndex(TableName As String, IndexName As String, ParamArray FieldNames() As String)
        TableName = TableName.ToUpper
        If Tables(TableName) Is Nothing Then
            Tables.Add(TableName, New BtrvTable(TableInfo(TableName).Path, TableInfo(TableName).TableDef))
        End If
        CType(Tables(TableName), BtrvTable).AddIndex(IndexName, FieldNames)
    End Sub

    ''' <summary>
    ''' Upper-cases the text outside single quotes, parses it when it differs from the last parsed
    ''' text, and runs Execute whenever parsing succeeds or is skipped. Errors are thrown as an
    ''' Exception carrying ErrorMessage. No record is read here; rows come from later GetNextRow
    ''' calls.
    ''' </summary>
    Public Sub ExecuteSQL(ByVal pSQL As String)
        ' Passando para Upper Case
        Dim SQLUpper As New StringBuilder
        Dim IsQuote As Boolean = False
        ' The quote state flips on each "'", so quoted text keeps its case: select nome from cli
        ' where uf = 'sp' becomes SELECT NOME FROM CLI WHERE UF = 'sp'.
        For I As Integer = 0 To pSQL.Length - 1
            If pSQL(I) = "'" Then IsQuote = Not IsQuote
            If IsQuote = False Then
                SQLUpper.Append(pSQL(I).ToString.ToUpper)
            Else
                SQLUpper.Append(pSQL(I))
            End If
        Next
        SQL = SQLUpper.ToString
        TempoSQL = System.Environment.TickCount

        ' Parsed state is cleared only for new text. A repeated statement keeps its fields,
        ' criteria and joins for reuse.
        If SQLProcessada <> SQL Then
            ' Limpando variáveis
            Where = ""
            Update = ""
            Insert = ""
            Delete = ""
            NCriterios = 0

            NJoins = 0
            NItensUpdate = 0
            OrderByDescending = False
            If ListFields IsNot Nothing Then ListFields.Clear()
            If ListTables IsNot Nothing Then ListTables.Clear()
            If GroupBy IsNot Nothing Then GroupBy.Clear()
            If OrderBy IsNot Nothing Then OrderBy.Clear()
            If Join IsNot Nothing Then Join.Clear()
            If ListAliasTables IsNot Nothing Then ListAliasTables.Clear()

            ' Ranges and index choices from the previous statement stay on the table objects, so
            ' each one is reset to no range and index 0 before the new statement sets its own.
            If Tables IsNot Nothing Then
                For I = 0 To Tables.Count - 1
                    Tables.Item(I).SetRangeOff()
                    Tables.Item(I).IndexNumber = 0
                Next
            End If
        End If
        mvarRowsAffected = 0
        mvarRowsReaded = 0
        ' Makes the next NextRow start again from the first (or last) record instead of continuing
        ' the previous scan.
        NewQuery = True
        If SQL <> SQLProcessada Then
            If ParseSQL() Then
                SQLProcessada = SQL
                If Not Execute() Then
                    ' Clearing SQLProcessada forces a full parse on the next call, even for the
                    ' same text.
                    SQLProcessada = ""
                    Throw New Exception(mvarErrorMessage)
                End If
            Else
                SQLProcessada = ""
                Throw New Exception(mvarErrorMessage)
            End If
        Else
            If Not Execute() Then
                SQLProcessada = ""
                Throw New Exception(mvarErrorMessage)
            End If
        End If
        TempoSQL = System.Environment.TickCount - TempoSQL
    End Sub

    ''' <summary>
    ''' Returns the first column of the first row, or Nothing when there is no row. For an aggregate
    ''' query this is the first aggregate value.
    ''' </summary>
    Public Function ExecuteScalar(ByVal pSQL As String) As Object
        Try
            ExecuteSQL(pSQL)
            Dim Dados(0) As Object
            If Me.GetNextRow(Dados) Then
                Return Dados(0)
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function ExecuteNonQuery(ByVal pSQL As String) As Integer
        Try
            ExecuteSQL(pSQL)
            ' Only UPDATE, DELETE and INSERT (whose parser sets NItensUpdate) touch records here;
            ' a SELECT returns 0 without reading. The empty loop drives GetNextRow through every
            ' matching record. For an INSERT the loop ends after one call, which sets RowsAffected
            ' to 1 on success.
            If NItensUpdate > 0 Or Delete <> "" Then
                Dim dados(200) As Object
                mvarRowsAffected = 0
                mvarRowsReaded = 0
                While GetNextRow(dados)
                End While
                Return mvarRowsAffected
            Else
                Return 0
            End If
        Catch ex As Exception
            ' A failure forces the next call to parse the text again.
            SQLProcessada = ""
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Turns the parsed names into table objects and prepares the statement, returning False with
    ''' ErrorMessage set on failure. The order matters: tables first, because later steps look them
    ''' up; then joins; then the statement-specific preparation; then WHERE criteria and key ranges;
    ''' and last the choice of TipoSQL.
    ''' </summary>
    Private Function Execute() As Boolean
        Dim BtrvTmp As IBtrvTable
        Dim VetAlias() As String
        Dim I As Integer
        '  Buscando ponteiro da tabela
        For I = 0 To ListTables.Count - 1
            ' For an "ALIAS=TABLE" entry, the real table sits just before it in ListTables, so it
            ' is already in Tables. The alias is registered with that entry. The ListTables entry
            ' becomes the bare alias, so a repeated statement takes the Else branch.
            If ListTables(I).IndexOf("=") <> -1 Then
                VetAlias = ListTables(I).Split("=")
                ListTables(I) = VetAlias(0)
                Tables.Add(VetAlias(0), Tables(VetAlias(1)))
            Else
                BtrvTmp = Tables(ListTables(I))
                ' Only missing entries and BtrvTable entries are bound to a path and definition
                ' here; other IBtrvTable entries registered by name are used as they are.
                If BtrvTmp Is Nothing OrElse TypeOf BtrvTmp Is BtrvTable Then
                    If TableInfo(ListTables(I)) Is Nothing Then
                        Dim TableDef As BtrvTableDef = Nothing
                        Dim TablePath As String = ""
                        ' For an unknown table the owner is asked through GetTableDef. The answer
                        ' is stored in TableInfo, so later statements find it without raising the
                        ' event.
                        RaiseEvent GetTableDef(ListTables(I), TablePath, TableDef)
                        If TableDef Is Nothing Then
                            mvarErrorMessage = "Tabela '" & ListTables(I) & "' não é uma tabela existente no banco de dados."
                            Return False
                        Else
                            TableInfo.Add(ListTables(I), New BtrieveTableInfo(TablePath, TableDef))
                        End If
                    End If
                    ' A missing object is created from the registry. An existing BtrvTable gets
                    ' its path refreshed, and its definition too when the registry has one.
                    If BtrvTmp Is Nothing Then
                        Dim NewTable As New BtrvTable(TableInfo(ListTables(I)).Path, TableInfo(ListTables(I)).TableDef)
                        Tables.Add(ListTables(I), NewTable)
                    Else
                        ' A tabela já foi acessada anteriormente mas cujo objeto Btrv já foi destruído pelo GarbageCollection
                        Tables(ListTables(I)).FileName = TableInfo(ListTables(I)).Path
                        If TableInfo(ListTables(I).ToString).TableDef IsNot Nothing Then
                            CType(Tables(ListTables(I).ToString), BtrvTable).TableDef = TableInfo(ListTables(I).ToString).TableDef
                        End If
                    End If
                End If
            End If
        Next
        '  Pegando definição do arquivo principal
        MainTableIndex = Tables.Find(ListTables(0))
        ' The main table is ListTables(0): the FROM table, or the only table of an UPDATE, INSERT
        ' or DELETE.
        MainTable = Tables.Item(MainTableIndex)
        '  Validando JOIN
        If Join.Count <> 0 Then
            ' Join validation needs the joined tables, which ParseJOIN added to ListTables and the
            ' loop above placed in Tables.
            If PreparaJoin() = False Then Return False
        Else
            NJoins = 0
        End If
        '  Preparando UPDATE/INSERT
        If Update <> "" Then
            ' At most one preparation runs: UPDATE, else INSERT, else SELECT when the statement is
            ' not a DELETE. A DELETE needs only its criteria.
            If PreparaUpdate() = False Then Return False
        ElseIf Insert <> "" Then
            If PreparaInsert() = False Then Return False
        ElseIf Delete = "" Then
            If PreparaSelect() = False Then Return False
        End If
        '  Otimizando critérios
        If Where <> "" Then
            ' A criteria error stops only an UPDATE. Other statements go on with the criteria as
            ' parsed.
            If OtimizaCriterios(Where) = False Then
                If Update <> "" Then Return False
            End If
            ' Key ranges are tried only when OtimizeSQL is on, the main table is indexed and the
            ' WHERE has no OR. A range taken from one criterion could shut out records that
            ' another OR branch would accept.
            If mvarOtimizeSQL AndAlso Tables(ListTables(0)).IsIndexed AndAlso Where.IndexOf(" OR ") = -1 Then
                OtimizaQuery()
            End If
        Else
            NCriterios = 0
        End If
        ' Determinando TipoSQL
        If FuncaoAgregada = False Then
            ' Aggregate selects come first. Otherwise, with no update items the statement is a
            ' DELETE when Delete is set, else a simple or join select by the number of ListTables
            ' entries; with update items it is an UPDATE or INSERT. FROM T AS X leaves two
            ' entries, so it runs as eSelectJoin, which without a JOIN just walks the main table.
            If NItensUpdate = 0 Then
                If Delete <> "" Then
                    TipoSQL = eTipoSQL.eDelete
                ElseIf ListTables.Count = 1 Then
                    TipoSQL = eTipoSQL.eSelectSimples
                Else
                    TipoSQL = eTipoSQL.eSelectJoin
                End If
            Else
                If Update <> "" Then
                    TipoSQL = eTipoSQL.eUpdate
                ElseIf Insert <> "" Then
                    TipoSQL = eTipoSQL.eInsert
                End If
            End If
        Else
            TipoSQL = eTipoSQL.eSelectFuncaoAgregada
        End If
        Return True
    End Function

    ''' <summary>
    ''' Validates the select list and fills in each field's table, index, type and size, expanding
    ''' "*" and "TABLE.*". Returns False with ErrorMessage when a field is not found or an aggregate
    ''' list is mixed. It also picks the main-table key that matches ORDER BY.
    ''' </summary>
    Private Function PreparaSelect() As Boolean

        Dim VetCampos As New ArrayList
        Dim Campo As SQLField
        Dim NomeCampo1, NomeTabela1 As String
        Dim Encontrou As Boolean
        Dim IndexTable As Integer

        Dim PosPonto, PosPrimeiroParenteses As Integer, NomeCampoPesq, NomeTabelaPesq As String

        ' Verificando se existe "*" ("SELECT *")
        Dim mAll As Boolean = False
        MostrarTodosCampos = False

        ' MostrarTodosCampos is set only for a leading bare "*". "T.*" or a later "*" still
        ' expands the list, but rows are then built field by field. Any "*" in a name sets mAll,
        ' so COUNT(*) also goes through the copy loop, where it is kept as a normal field.
        If ListFields(0).FieldName = "*" Then
            mAll = True
            MostrarTodosCampos = True
        Else
            For I As Integer = 0 To ListFields.Count - 1
                If ListFields(I).FieldName.IndexOf("*") <> -1 Then
                    mAll = True
                    Exit For
                End If
            Next
        End If
        If mAll Then
            ' Copiando todos os campos das tabelas envolvidas nestes casos
            Dim Retorno As New SQLFieldCollection
            For I As Integer = 0 To ListFields.Count - 1
                ' "*" takes every field of the main table and "T.*" every field of T. Fields are
                ' copied in table order, each with its index, type and size.
                If ListFields(I).FieldName = "*" OrElse ListFields(I).FieldName.EndsWith(".*") Then
                    ' Determinando tabela caso exista campos com "tabela.*"
                    PosPonto = ListFields(I).FieldName.IndexOf(".")
                    If PosPonto <> -1 Then
                        NomeTabelaPesq = ListFields(I).FieldName.Substring(0, PosPonto)
                    Else
                        NomeTabelaPesq = ListTables(0)
                    End If
                    ' Copiando todos os campos
                    IndexTable = Tables.Find(NomeTabelaPesq)
                    Dim NewTable As IBtrvTable = Tables.Item(IndexTable)
                    For J As Integer = 0 To NewTable.FieldCount - 1
                        Encontrou = False
                        ' A field that was already named in the original list gets a "TABLE.FIELD"
                        ' caption, so its two copies can be told apart.
                        If ListFields.Find(NewTable(J)) <> -1 Then
                            Encontrou = True
                        End If
                        PosPonto = Retorno.Add(NewTable(J))
                        If Encontrou = False Then
                            Retorno.Item(PosPonto).Caption = Retorno.Item(PosPonto).FieldName
                        Else
                            Retorno.Item(PosPonto).Caption = NomeTabelaPesq & "." & Retorno.Item(PosPonto).FieldName
                        End If
                        Retorno.Item(PosPonto).TableIndex = IndexTable
                        Retorno.Item(PosPonto).FieldIndex = J
                        Retorno.Item(PosPonto).TableName = NomeTabelaPesq
                        Retorno.Item(PosPonto).FieldType = NewTable.FieldType(Retorno(PosPonto).FieldName)
                        Retorno.Item(PosPonto).BtrieveFieldType = NewTable.FieldBtrieveType(Retorno(PosPonto).FieldName)
                        Retorno.Item(PosPonto).FieldSize = NewTable.FieldSize(Retorno(PosPonto).FieldName)
                    Next
                Else
                    ' Campo normal
                    Retorno.Add(ListFields(I))
                End If
            Next
            ListFields = Retorno
        Else
            MostrarTodosCampos = False
        End If

        ' Verificando se função agregada e validando campos
        Dim Encontrado As Boolean
        ' Once any item is an aggregate, every item must be one, and each aggregate's parameter
        ' must be a field of the main table, whose type it takes. COUNT(*) has no parameter and is
        ' typed Integer. The outer loop exits after this, so aggregate lists skip the field
        ' validation below.
        FuncaoAgregada = False
        For I As Integer = 0 To ListFields.Count - 1
            NomeCampo1 = ListFields(I).FieldName
            PosPrimeiroParenteses = NomeCampo1.IndexOf("(")
            If PosPrimeiroParenteses <> -1 Then NomeCampo1 = NomeCampo1.Substring(0, PosPrimeiroParenteses)
            If Array.IndexOf(FA, NomeCampo1) <> -1 Then
                For J As Integer = 0 To ListFields.Count - 1
                    NomeCampoPesq = ListFields(J).FieldName
                    PosPrimeiroParenteses = NomeCampoPesq.IndexOf("(")
                    If PosPrimeiroParenteses <> -1 Then NomeCampoPesq = NomeCampoPesq.Substring(0, PosPrimeiroParenteses)
                    If Array.IndexOf(FA, NomeCampoPesq) = -1 Then
                        mvarErrorMessage = "Campo '" & NomeCampoPesq & "' não é uma função agregada."
                        Return False
                    Else
                        ' Verificando a validade do campo parametro
                        If ListFields.Item(J).Parameter <> Nothing And ListFields(J).FieldName <> "*" Then
                            If Tables(ListTables(0)).IsField(ListFields(J).Parameter) Then
                                ListFields.Item(J).FieldType = Tables(ListTables(0)).FieldType(ListFields(J).Parameter)
                                ListFields.Item(J).BtrieveFieldType = Tables(ListTables(0)).FieldBtrieveType(ListFields(J).Parameter)
                            Else
                                mvarErrorMessage = "Parametro '" & ListFields.Item(J).Parameter & "' não é um campo válido da tabela '" & ListTables(0).ToString & "'."
                                Return False
                            End If
                        ElseIf NomeCampoPesq = "COUNT" Then
                            ' COUNT(*) has no field to take its type from.
                            ListFields.Item(J).FieldType = GetType(Integer)
                            ListFields.Item(J).BtrieveFieldType = TBtrieveFieldType.TInt32
                        End If
                    End If
                Next
                FuncaoAgregada = True
                Exit For
            End If

            ' Validando Campos
            ' 1. Verifica se é texto, função ou número
            If ListFields(I).FieldName.IndexOfAny("(+-*/".ToCharArray) <> -1 Or ListFields(I).FieldName.Substring(0, 1) = "'" Then
                ' A name containing "(" or an arithmetic sign, or starting with a quote, is an
                ' expression or literal. EvalWhere evaluates it for each row; it is not a stored
                ' field.
                ListFields(I).IsCalculated = True
            ElseIf InternalFunctions.ContainsKey(ListFields(I).FieldName) Then
                ListFields(I).IsCalculated = True
            Else
                Encontrado = False
                ListFields(I).IsCalculated = False
                ' For an unqualified name, the first table in ListTables that has it wins. A name
                ' present in both the main table and a joined table therefore resolves to the main
                ' table.
                If ListFields(I).FieldName.IndexOf(".") = -1 Then
                    '  Não informado nome da tabela
                    For J As Integer = 0 To ListTables.Count - 1
                        IndexTable = Tables.Find(ListTables(J))
                        If Tables.Item(IndexTable).IsField(ListFields(I).FieldName) Then
                            ' Campo está na lista de campos
                            ListFields.Item(I).TableName = ListTables.Item(J)
                            ListFields.Item(I).TableIndex = IndexTable
                            ListFields.Item(I).FieldIndex = Tables.Item(IndexTable).FieldIndex(ListFields(I).FieldName)
                            ListFields.Item(I).FieldType = Tables.Item(IndexTable).FieldType(ListFields(I).FieldName)
                            ListFields.Item(I).BtrieveFieldType = Tables.Item(IndexTable).FieldBtrieveType(ListFields(I).FieldName)
                            ListFields.Item(I).FieldSize = Tables.Item(IndexTable).FieldSize(ListFields(I).FieldName)
                            Encontrado = True
                            Exit For
                        End If
                    Next
                Else
                    ' Informado nome da tabela
                    ListFields.Item(I).TableName = ListFields(I).FieldName.Substring(0, ListFields(I).FieldName.IndexOf("."))
                    ' A qualifier that is not a table name is looked up as an alias and replaced
                    ' by the real table name.
                    IndexTable = Tables.Find(ListFields.Item(I).TableName)
                    If IndexTable = -1 Then
                        ' Verificando pelas tabelas com alias
                        ListFields.Item(I).TableName = ListAliasTables.Item(ListFields.Item(I).TableName)
                        IndexTable = Tables.Find(ListFields.Item(I).TableName)
                    End If
                    If IndexTable <> -1 Then
                        ListFields.Item(I).TableIndex = IndexTable
                        ' With one table the qualifier is dropped, so "CLI.NOME" becomes "NOME" as
                        ' the column name. With several tables the qualified name stays, which
                        ' keeps same-named fields of different tables distinct as DataTable
                        ' columns.
                        If ListTables.Count = 1 Then
                            ' Apenas uma tabela - Nome do campo join = Nome do campo sem tabela
                            ListFields.Item(I).FieldName = ListFields(I).FieldName.Substring(ListFields(I).FieldName.IndexOf(".") + 1)
                            ListFields.Item(I).FieldIndex = Tables.Item(IndexTable).FieldIndex(ListFields.Item(I).FieldName)
                            ListFields.Item(I).FieldType = Tables.Item(IndexTable).FieldType(ListFields.Item(I).FieldName)
                            ListFields.Item(I).BtrieveFieldType = Tables.Item(IndexTable).FieldBtrieveType(ListFields.Item(I).FieldName)
                            ListFields.Item(I).FieldSize = Tables.Item(IndexTable).FieldSize(ListFields.Item(I).FieldName)
                        Else
                            ' Mais de uma tabela - Nome do campo = Nome da tabela.Nome do campo
                            ' Determinando indice e tipo a partir da tabela
                            NomeCampoPesq = ListFields.Item(I).FieldName.Substring(ListFields.Item(I).FieldName.IndexOf(".") + 1)
                            ListFields.Item(I).FieldIndex = Tables.Item(IndexTable).FieldIndex(NomeCampoPesq)
                            ListFields.Item(I).FieldType = Tables.Item(IndexTable).FieldType(NomeCampoPesq)
                            ListFields.Item(I).BtrieveFieldType = Tables.Item(IndexTable).FieldBtrieveType(NomeCampoPesq)
                            ListFields.Item(I).FieldSize = Tables.Item(IndexTable).FieldSize(NomeCampoPesq)
                        End If
                        Encontrado = True
                    End If
                End If
                ' 4. A partir deste ponto já procurou em todas as tabelas e não encontrou
                If Not Encontrado Then
                    mvarErrorMessage = "Campo '" & ListFields.Item(I).FieldName & "' não pertence a nenhuma tabela"
                    Return False
                End If
            End If
        Next
        ' When the ORDER BY fields form a key of the main table, the scan uses that key. Otherwise
        ' the index set earlier is kept.
        If OrderBy IsNot Nothing Then
            ' Definindo qual o melhor índice
            Dim KeyNumber As Integer = Tables(ListTables(0).ToString).KeyNumber(OrderBy.ToArray)
            If KeyNumber <> -1 Then
                Tables(ListTables(0).ToString).IndexNumber = KeyNumber
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Converts each stored JOIN string into a VetJoin entry. The operand whose table is the joined
    ''' table becomes Exp1 and must be one of its keys; the other operand becomes Exp2. For JOIN
    ''' ITENS ON PED.NUM = ITENS.NUM, PED.NUM is Exp2, and ITENS.NUM must be a key of ITENS.
    ''' </summary>
    Private Function PreparaJoin() As Boolean
        Dim VetExpJoin() As String
        Dim I As Integer, KeyNumber As Integer, Campo As Integer, IndexTable As Integer
        Dim NomeTabela, NomeCampo As String
        Dim FieldPos1, FieldPos2 As Integer

        For I = 0 To Join.Count - 1
            ' Parts are 0 join kind, 1 joined table, and 2 and 3 the ON operands. Both operands
            ' must be qualified.
            VetExpJoin = Join(I).Split("|")
            If VetExpJoin(2).IndexOf(".") = -1 Or VetExpJoin(3).IndexOf(".") = -1 Then
                mvarErrorMessage = "JOIN: Obrigatório indicar <Tabela>.<Campo>"
                Return False
            Else
                ' Descobrindo em que posição está a tabela do arquivo principal (Tabela1.Campo = Tabela2.Campo) ou (Tabela2.Campo = Tabela1.Campo)
                NomeTabela = VetExpJoin(2).Substring(0, VetExpJoin(2).IndexOf("."))
                If NomeTabela = VetExpJoin(1) Then
                    FieldPos1 = 2 : FieldPos2 = 3
                Else
                    FieldPos1 = 3 : FieldPos2 = 2
                End If
                For J As Integer = 2 To 3
                    NomeTabela = VetExpJoin(J).Substring(0, VetExpJoin(J).IndexOf("."))
                    IndexTable = Tables.Find(NomeTabela)
                    If IndexTable <> -1 Then
                        Select Case J
                            Case FieldPos1
                                VetJoin(I).Exp1TableIndex = IndexTable
                                NomeCampo = VetExpJoin(J).Substring(VetExpJoin(J).IndexOf(".") + 1)
                                Campo = Tables(IndexTable).FieldIndex(NomeCampo)
                                If Campo <> -1 Then
                                    VetJoin(I).Exp1FieldIndex = Campo
                                Else
                                    mvarErrorMessage = String.Format("JOIN: Campo {0} não existe na tabela {1}", NomeCampo, NomeTabela)
                                    Return False
                                End If
                                ' Verificando se é chave
                                KeyNumber = Tables.Item(IndexTable).KeyNumber(NomeCampo)
                                If KeyNumber <> -1 Then
                                    VetJoin(I).IsKeyExp1 = True
                                    VetJoin(I).Exp1KeyIndex = KeyNumber
                                Else
                                    mvarErrorMessage = String.Format("JOIN: Campo {0} da tabela {1} deve ser obrigatoriamente uma chave", NomeCampo, NomeTabela)
                                    Return False
                                End If
                            Case FieldPos2
                                VetJoin(I).Exp2TableIndex = IndexTable
                                NomeCampo = VetExpJoin(J).Substring(VetExpJoin(J).IndexOf(".") + 1)
                                Campo = Tables(IndexTable).FieldIndex(NomeCampo)
                                If Campo <> -1 Then
                                    VetJoin(I).Exp2FieldIndex = Campo
                                Else
                                    mvarErrorMessage = String.Format("JOIN: Campo {0} não existe na tabela {1}", NomeCampo, NomeTabela)
                                    Return False
                                End If
                                ' Verificando se é chave
                                KeyNumber = Tables.Item(IndexTable).KeyNumber(NomeCampo)
                                ' The Exp2 side may be any field. Its key data is recorded only
                                ' when it happens to be a key.
                                If KeyNumber <> -1 Then
                                    VetJoin(I).IsKeyExp2 = True
                                    VetJoin(I).Exp2KeyIndex = KeyNumber
                                End If
                        End Select
                    Else
                        mvarErrorMessage = String.Format("JOIN: Tabela {0} não foi indicada na SELECT/JOIN", NomeTabela)
                        Return False
                    End If
                Next
            End If
        Next
        ' NJoins equals Join.Count only after every join has been validated.
        NJoins = Join.Count
        Return True
    End Function

    ''' <summary>
    ''' Splits the WHERE text into VetCriterios, one entry per comparison, from left to right. Each
    ''' pass reads Exp1 up to the operator, then the operator, then Exp2 up to AND/OR. It records
    ''' the AND/OR and rebuilds the remaining text as the next Exp. Parentheses are dropped. An
    ''' unqualified left operand that names no field gives False, but parsing continues.
    ''' </summary>
    Private Function OtimizaCriterios(ByVal Exp As String) As Boolean
        Dim Op, Exp1, Exp2, NomeTabela, NomeCampo As String, Oper, Logic As String, Res As Integer
        Dim bAchouCampo As Boolean
        Dim sExp1 As New StringBuilder, sExp2 As New StringBuilder, sResto As New StringBuilder, CmpSubQuery As String
        NCriterios = 0
        Dim Resp As Boolean = True

        ' Parseando Where
        Do While Exp <> ""
            '	Descobrindo Exp1
            If Exp(0) = "(" Then Exp = Exp.Substring(1)
            ' Tokens before the operator are joined without spaces, so PRECO * 2 becomes PRECO*2
            ' in Exp1.
            Oper = UString.GetNextToken(Exp, 0)
            Do While "<>=".IndexOf(Oper) = -1 AndAlso Oper <> "LIKE" AndAlso Oper <> "BETWEEN" AndAlso Oper <> "IN"
                If Oper <> "(" And Oper <> ")" Then sExp1.Append(Oper)
                Oper = UString.GetNextToken(Exp)
            Loop
            Op = Oper
            '  Descobrindo Operador
            Oper = UString.GetNextToken(Exp)
            ' Two-character operators arrive as two tokens: "<" then "=" gives "<=", "<" then ">"
            ' gives "<>", and ">" then "=" gives ">=".
            If Oper = "=" Or Oper = ">" Then
                Op = Op & Oper
                Oper = UString.GetNextToken(Exp)
            End If

            Select Case Op
                Case "="
                    VetCriterios(NCriterios).Op = Operadores.opIgual
                Case "<"
                    VetCriterios(NCriterios).Op = Operadores.opMenor
                Case "<="
                    VetCriterios(NCriterios).Op = Operadores.opMenorIgual
                Case ">"
                    VetCriterios(NCriterios).Op = Operadores.opMaior
                Case ">="
                    VetCriterios(NCriterios).Op = Operadores.opMaiorIgual
                Case "<>"
                    VetCriterios(NCriterios).Op = Operadores.opDiferente
                Case "LIKE"
                    VetCriterios(NCriterios).Op = Operadores.opLike
                Case "IN"
                    VetCriterios(NCriterios).Op = Operadores.opIn
            End Select
            VetCriterios(NCriterios).OpStr = Op


            '  Descobrindo Exp2
            Do While Oper <> "AND" AndAlso Oper <> "OR" AndAlso Oper <> ""
                If Oper <> "(" And Oper <> ")" Then sExp2.Append(Oper)
                Oper = UString.GetNextToken(Exp)
            Loop
            Logic = Oper


            With VetCriterios(NCriterios)

                '  Preenchendo Exp1
                .Exp1 = sExp1.ToString.Trim("'")

                ' A left side that starts with a digit or a quote is a constant. Anything else is
                ' looked up as a field.
                If Char.IsDigit(sExp1.Chars(0)) Or sExp1.Chars(0) = "'" Then
                    .IsConstantExp1 = True
                Else
                    .IsConstantExp1 = False

                    If .Exp1.IndexOf(".") = -1 Then
                        ' Não informado nome da tabela
                        ' Pode ser 
                        '   - campo, 
                        '   - função,
                        '   - string formada por campos, funções e elementos matemáticos,
                        '   - função matemática junto com campo
                        Dim Encontrado As Boolean = False
                        ' The first listed table that has the field wins, as in PreparaSelect.
                        ' IsKeyExp1 marks a single-field key.
                        For I As Integer = 0 To ListTables.Count - 1
                            If Tables(ListTables(I).ToString).IsField(.Exp1) Then
                                '   - campo
                                .IsKeyExp1 = Tables(ListTables(I).ToString).IsKey(.Exp1)
                                '  Verificando se existe chave composta
                                If NCriterios > 0 Then
                                    ' When the previous criterion's field was marked as a key, the
                                    ' left operands of all criteria so far go to IsKey together.
                                    ' The result sets IsKeyExp1 and IsCompositeKeyExp1, which
                                    ' OtimizaQuery's fallback reads.
                                    If VetCriterios(NCriterios - 1).IsKeyExp1 Then
                                        Dim VetKeys(NCriterios) As String
                                        For J As Integer = 0 To NCriterios
                                            VetKeys(J) = VetCriterios(J).Exp1
                                        Next
                                        .IsKeyExp1 = Tables(ListTables(I).ToString).IsKey(VetKeys)
                                        .IsCompositeKeyExp1 = .IsKeyExp1
                                    Else
                                        .IsCompositeKeyExp1 = False
                                    End If
                                Else
                                    .IsCompositeKeyExp1 = False
                                End If
                                .Exp1FieldIndex = Tables(ListTables(I).ToString).FieldIndex(.Exp1)
                                .Exp1TableIndex = Tables.Find(ListTables(I).ToString)
                                Encontrado = True
                                Exit For
                            End If
                        Next
                        If Encontrado Then
                            .IsFieldExp1 = True
                        Else
                            .IsFieldExp1 = False
                            Resp = False
                            mvarErrorMessage = "Campo '" & sExp1.ToString & "' da WHERE não é um campo válido de nenhuma tabela listada na SQL"
                        End If
                    Else
                        ' Informado nome da tabela
                        Dim NomeCampoTmp As String = .Exp1.Substring(.Exp1.IndexOf(".") + 1)
                        Dim NomeTabelaTmp As String = .Exp1.Substring(0, .Exp1.IndexOf("."))
                        Dim IdxTabelaTmp As Integer = Tables.Find(NomeTabelaTmp)
                        ' An unknown qualifier is treated as an alias, and Exp1 is rewritten with
                        ' the real table name so that ProcuraChaveQuery can match it against the
                        ' main table name.
                        If IdxTabelaTmp = -1 Then
                            ' Verificando pelas tabelas com alias
                            NomeTabelaTmp = ListAliasTables.Item(NomeTabelaTmp)
                            IdxTabelaTmp = Tables.Find(NomeTabelaTmp)
                            If IdxTabelaTmp <> -1 Then
                                .Exp1 = NomeTabelaTmp & "." & NomeCampoTmp
                            End If
                        End If
                        .Exp1TableIndex = IdxTabelaTmp
                        ' Armazenando o campo sem a tabela para uso posterior
                        .Exp1FieldIndex = Tables.Item(IdxTabelaTmp).FieldIndex(NomeCampoTmp)
                        .IsKeyExp1 = Tables.Item(IdxTabelaTmp).IsKey(NomeCampoTmp)
                    End If
                End If

                '  Preenchendo Exp2
                If Char.IsDigit(sExp2.Chars(0)) OrElse sExp2.Chars(0) = "'" OrElse Op = "IN" Then
                    .IsConstantExp2 = True
                Else
                    .IsConstantExp2 = False
                End If
                ' Quotes are trimmed only at the ends, so 'SP' becomes SP.
                .Exp2 = sExp2.ToString.Trim("'")
                '  Criando ListaValores caso exista operador IN
                If Op = "IN" Then
                    ' For an IN list the outer parentheses are trimmed, the text is split on
                    ' commas, and each value without quotes becomes a key: IN ('A','B') yields
                    ' keys A and B. A repeated value makes SortedList.Add throw ArgumentException.
                    .Exp2 = sExp2.ToString.Trim("(", ")")
                    .ListaValores = New SortedList(Of String, String)
                    Dim VetValores() As String = .Exp2.ToString.Split(",")
                    For I As Integer = 0 To VetValores.Length - 1
                        VetCriterios(NCriterios).ListaValores.Add(VetValores(I).Trim("'"), VetValores(I).Trim("'"))
                    Next
                End If

                ' A right side that is not a constant is marked as a field here.
                ' AvaliaExpressaoLogica still evaluates it through EvalWhere.Eval, whose Variable
                ' handler reads the field.
                If .IsConstantExp2 = False Then
                    ' Analise pelo Exp2       
                    .IsFieldExp2 = True
                    .IsConstantExp2 = False
                    If .Exp2.IndexOf(".") = -1 Then
                        ' Não informado nome da tabela
                        For I As Integer = 0 To ListTables.Count - 1
                            If Tables(ListTables(I).ToString).IsField(.Exp2) Then
                                .IsKeyExp2 = Tables.Item(ListTables(I).ToString).IsKey(.Exp2)
                                .Exp2FieldIndex = Tables.Item(ListTables(I).ToString).FieldIndex(.Exp2)
                                .Exp2TableIndex = I
                                Exit For
                            End If
                        Next
                    Else
                        ' Informado nome da tabela
                        Dim NomeCampoTmp As String = .Exp2.Substring(.Exp2.IndexOf(".") + 1)
                        Dim NomeTabelaTmp As String = .Exp2.Substring(0, .Exp2.IndexOf("."))
                        Dim IdxTabelaTmp As Integer = Tables.Find(NomeTabelaTmp)
                        If IdxTabelaTmp = -1 Then
                            ' Verificando pelas tabelas com alias
                            NomeTabelaTmp = ListAliasTables.Item(NomeTabelaTmp)
                            IdxTabelaTmp = Tables.Find(NomeTabelaTmp)
                            If IdxTabelaTmp <> -1 Then
                                .Exp2 = NomeTabelaTmp & "." & NomeCampoTmp
                            End If
                        End If
                        .Exp2TableIndex = IdxTabelaTmp
                        ' Armazenando o campo sem a tabela para uso posterior
                        .Exp2FieldIndex = Tables.Item(IdxTabelaTmp).FieldIndex(NomeCampoTmp)
                        .IsKeyExp2 = Tables.Item(IdxTabelaTmp).IsKey(NomeCampoTmp)
                    End If
                End If
                '	Determinando lógica entre os campos
                '  Gravando Operação Lógica, Expressão2 e Logica entre campos   

                If Oper <> "" Then
                    ' BooleanOp of this criterion records the connector that follows it. The last
                    ' criterion's BooleanOp is never read, since evaluation uses entry I - 1.
                    Select Case Logic
                        Case "AND"
                            VetCriterios(NCriterios).BooleanOp = OpBooleanos.opAnd
                        Case "OR"
                            VetCriterios(NCriterios).BooleanOp = OpBooleanos.opOr
                    End Select
                    ' Pegando próxima expressão lógica (AND/OR)
                    NCriterios += 1
                    ' Rebuilds the rest of the WHERE from the remaining tokens. Only AND, OR, LIKE
                    ' and IN get spaces around them, so those words stay separate tokens in the
                    ' next pass.
                    Oper = UString.GetNextToken(Exp)
                    Do While Oper <> ""
                        If Oper = "AND" OrElse Oper = "OR" OrElse Oper = "LIKE" OrElse Oper = "IN" Then
                            sResto.Append(" " & Oper & " ")
                        Else
                            sResto.Append(Oper)
                        End If
                        Oper = UString.GetNextToken(Exp)
                    Loop
                    Exp = sResto.ToString
                Else
                    Exp = ""
                End If
            End With
            sExp1 = New StringBuilder
            sExp2 = New StringBuilder
            sResto = New StringBuilder
        Loop
        '  Completando informações da última expressao
        NCriterios += 1
        ' NCriterios grew once per connector inside the loop and once after it, so it equals the
        ' number of comparisons parsed: A = 1 AND B > 5 gives 2.
        Return Resp
    End Function

    ''' <summary>
    ''' Collects main-table fields compared with a constant by a compatible operator, and returns
    ''' the number of a key built from them, or -1. A field counts when it is unqualified, qualified
    ''' with the main table's name, or qualified with an alias of it. "=" accepts = and &gt;=
    ''' criteria, "&gt;=" and "&lt;=" also accept "=", and "&gt;" and "&lt;" accept only themselves.
    ''' Each field is taken once, in WHERE order, and VetValores receives the matching constants at
    ''' the same positions.
    ''' </summary>
    Private Function ProcuraChaveQuery(ByVal Operador As Operadores, ByVal VetCampos() As String, VetValores() As Object, ByVal ChaveAtual As Integer) As Integer
        Dim Indice As Integer, J As Integer = 0
        Dim BtrvTmp As IBtrvTable = MainTable
        Dim NomeTabela As String = ListTables(0)
        Dim NomeTabelaTmp As String = ""
        Dim Indice1 As Integer = -1, Campo, NomeCampo As String

        Dim IdxTmp, K As Integer
        '  Inicializando vetor
        For I As Integer = 0 To VetCampos.Length - 1
            VetCampos(I) = ""
        Next
        K = 0
        ' Each criterion's "TABLE.FIELD" is split so that the table part can be checked against
        ' the main table name, or against an alias of it through ListAliasTables.
        For I As Integer = 0 To NCriterios - 1
            IdxTmp = VetCriterios(I).Exp1.IndexOf(".")
            If IdxTmp <> -1 Then
                NomeTabelaTmp = VetCriterios(I).Exp1.Substring(0, IdxTmp)
                NomeCampo = VetCriterios(I).Exp1.Substring(IdxTmp + 1)
            Else
                NomeTabelaTmp = ""
                NomeCampo = VetCriterios(I).Exp1
            End If
            If NomeTabelaTmp <> "" Then
                If ListAliasTables.TryGetValue(NomeTabelaTmp, Campo) = False Then
                    Campo = ""
                End If
            Else
                Campo = ""
            End If


            If VetCriterios(I).Op = Operador OrElse
               (Operador = Operadores.opMaiorIgual AndAlso VetCriterios(I).Op = Operadores.opIgual) OrElse
               (Operador = Operadores.opIgual AndAlso VetCriterios(I).Op = Operadores.opMaiorIgual) OrElse
               (Operador = Operadores.opMenorIgual AndAlso VetCriterios(I).Op = Operadores.opIgual) Then

                If VetCriterios(I).IsConstantExp1 = False AndAlso
                   VetCriterios(I).IsConstantExp2 = True AndAlso
                   (NomeTabelaTmp = NomeTabela Or
                    NomeTabelaTmp = "" Or Campo = NomeTabela) Then
                    Dim EncontrouCampoRepetido As Boolean = False
                    For J = 0 To K
                        If VetCampos(J) = NomeCampo Then
                            EncontrouCampoRepetido = True
                            Exit For
                        End If
                    Next
                    If Not EncontrouCampoRepetido Then
                        VetCampos(K) = NomeCampo
                        VetValores(K) = VetCriterios(I).Exp2
                        K = K + 1
                    End If
                End If
            End If
        Next
        '  Procurando indice de campos existentes
        If K > 0 Then
            ' Example: fields A, B and C with no key on all three. C is blanked and (A, B) is
            ' tried, then B is blanked and (A) is tried. The first field is never dropped, and
            ' VetValores is blanked at the same positions so values stay aligned.
            Indice1 = BtrvTmp.KeyNumber(VetCampos)
            If Indice1 = -1 Then
                '  Procurando indices com N-1 campos
                J = K - 1
                Do While Indice1 = -1 And J > 0
                    VetCampos(J) = ""
                    VetValores(J) = ""
                    Indice1 = BtrvTmp.KeyNumber(VetCampos)
                    J = J - 1
                Loop
            End If
            ' ChaveAtual is the key chosen by an earlier call from OtimizaQuery. A different key
            ' is refused with -1, so both ends of the range refer to the same index.
            If Indice1 = ChaveAtual Or ChaveAtual = -1 Then
                Return Indice1
            Else
                Return -1
            End If
        Else
            Return -1
        End If
    End Function

    ''' <summary>
    ''' Sets the main table's index and key ranges from an all-AND WHERE so the scan can be
    ''' narrowed; NextRow still checks each visited record with RowIsValid. Each criterion asks
    ''' ProcuraChaveQuery for a key that fits its operator and sets a lower and/or upper bound. When
    ''' no lower bound results, simpler patterns on the first one or two criteria are tried.
    ''' </summary>
    Private Sub OtimizaQuery()
        Dim Tabela, Expressao As String
        Dim TagOpAndOr As Boolean, Indice As Integer, Sinal As Boolean
        Dim FCMinAchado As Boolean = False, FCMaxAchado As Boolean = False, Tipo As Boolean
        Dim Concateno As Boolean
        Dim BtrvTmp As IBtrvTable = MainTable
        Dim CamposOrderBy(), CamposGroupBy(), KeyComposta As String
        Dim ExpTmp As String, TabelaTmp As String
        Indice = -1

        '   1. Descobrindo se tem Chave + OrderBy/GroupBy
        TagOpAndOr = True
        ' The last criterion's BooleanOp is not part of the chain, hence the loop stops at
        ' NCriterios - 2.
        For I As Integer = 0 To NCriterios - 2
            '   2. Descobrindo se só tem OR
            TagOpAndOr = TagOpAndOr And VetCriterios(I).BooleanOp = OpBooleanos.opAnd
        Next

        If TagOpAndOr Then
            Dim VetCampos(NCriterios - 1) As String
            Dim VetValores(NCriterios - 1) As Object
            ' Indice carries the key found so far, and later criteria must agree with it. For COD
            ' >= 10 AND COD <= 20 with a key on COD, the first criterion sets an inclusive lower
            ' bound of 10 and the second an inclusive upper bound of 20; then the loop exits.
            For I As Integer = 0 To NCriterios - 1
                Indice = ProcuraChaveQuery(VetCriterios(I).Op, VetCampos, VetValores, Indice)

                If Indice <> -1 Then
                    BtrvTmp.IndexNumber = Indice
                    Select Case VetCriterios(I).Op
                        ' An equality fixes both ends. The upper end first gathers = and <= fields
                        ' on the same key, so A = 1 AND B <= 9 can bound (A, B) up to (1, 9) when
                        ' both map to that key. Otherwise the equality values serve as the upper
                        ' end too.
                        Case Operadores.opIgual
                            If FCMinAchado = False Then
                                BtrvTmp.SetMinRangeCompositeKey(VetCampos, VetValores, True)
                                FCMinAchado = True
                            End If
                            If FCMaxAchado = False Then
                                Dim VetCamposLet(NCriterios) As String, VetValoresLet(NCriterios) As Object
                                If ProcuraChaveQuery(Operadores.opMenorIgual, VetCamposLet, VetValoresLet, Indice) <> -1 Then
                                    BtrvTmp.SetMaxRangeCompositeKey(VetCamposLet, VetValoresLet, True)
                                Else
                                    BtrvTmp.SetMaxRangeCompositeKey(VetCampos, VetValores, True)
                                End If
                                FCMaxAchado = True
                            End If
                        Case Operadores.opMaiorIgual
                            If FCMinAchado = False Then
                                BtrvTmp.SetMinRangeCompositeKey(VetCampos, VetValores, True)
                                FCMinAchado = True
                            End If
                        Case Operadores.opMenorIgual
                            If FCMaxAchado = False Then
                                BtrvTmp.SetMaxRangeCompositeKey(VetCampos, VetValores, True)
                                FCMaxAchado = True
                            End If
                        Case Operadores.opMaior
                            If FCMinAchado = False Then
                                BtrvTmp.SetMinRangeCompositeKey(VetCampos, VetValores, False)
                                FCMinAchado = True
                            End If
                        Case Operadores.opMenor
                            If FCMaxAchado = False Then
                                BtrvTmp.SetMaxRangeCompositeKey(VetCampos, VetValores, False)
                                FCMaxAchado = True
                            End If
                    End Select

                End If
                ' Once both ends are set, later criteria cannot change the range.
                If FCMinAchado And FCMaxAchado Then Exit For
            Next
            '   4. Se encontrou recupera só este registro
            If FCMinAchado = False Then
                '   5. Verificando se exitem dois critérios
                If NCriterios = 2 AndAlso VetCriterios(0).IsKeyExp1 AndAlso VetCriterios(1).IsKeyExp1 _
                AndAlso VetCriterios(0).BooleanOp = OpBooleanos.opAnd AndAlso
                    VetCriterios(0).OpStr <> "<>" AndAlso VetCriterios(1).OpStr <> "<>" Then
                    '   5.1 Verificando se os campos são iguais 
                    If VetCriterios(0).Exp1 = VetCriterios(1).Exp1 Then
                        ' Fallback for exactly two ANDed key criteria without <>. When both are on
                        ' the same field, they form one range: P > 10 AND P <= 20 gives an
                        ' exclusive lower bound of 10 and an inclusive upper bound of 20. The
                        ' Boolean argument says whether the bound itself is included.
                        BtrvTmp.IndexNumber = BtrvTmp.KeyNumber(VetCriterios(0).Exp1)
                        If VetCriterios(0).Op = Operadores.opMaiorIgual And VetCriterios(1).Op = Operadores.opMenorIgual Then
                            BtrvTmp.SetRange(VetCriterios(0).Exp1, VetCriterios(0).Exp2, VetCriterios(1).Exp2)
                        ElseIf VetCriterios(0).Op = Operadores.opMaiorIgual And VetCriterios(1).Op = Operadores.opMenor Then
                            BtrvTmp.SetMinRange(VetCriterios(0).Exp1, VetCriterios(0).Exp2, True)
                            BtrvTmp.SetMaxRange(VetCriterios(1).Exp1, VetCriterios(1).Exp2, False)
                        ElseIf VetCriterios(0).Op = Operadores.opMaior Then
                            BtrvTmp.SetMinRange(VetCriterios(0).Exp1, VetCriterios(0).Exp2, False)
                            If VetCriterios(1).Op = Operadores.opMenor OrElse VetCriterios(1).Op = Operadores.opMenorIgual Then
                                BtrvTmp.SetMaxRange(VetCriterios(0).Exp1, VetCriterios(1).Exp2, VetCriterios(1).Op = Operadores.opMenorIgual)
                            End If
                        ElseIf VetCriterios(0).Op = Operadores.opMenorIgual And VetCriterios(1).Op = Operadores.opMaiorIgual Then
                            BtrvTmp.SetRange(VetCriterios(0).Exp1, VetCriterios(1).Exp2, VetCriterios(0).Exp2)
                        ElseIf VetCriterios(0).Op = Operadores.opMenorIgual And VetCriterios(1).Op = Operadores.opMaior Then
                            BtrvTmp.SetMinRange(VetCriterios(0).Exp1, VetCriterios(1).Exp2, False)
                            BtrvTmp.SetMaxRange(VetCriterios(0).Exp1, VetCriterios(0).Exp2, True)
                        End If
                        '   5.2 Verificando se são campos de chave composta
                    ElseIf VetCriterios(1).IsCompositeKeyExp1 And VetCriterios(0).Op = VetCriterios(1).Op Then
                        ' Two criteria over a composite key with the same operator. "=" bounds
                        ' both ends with the pair of values; "<" or "<=" sets only the upper end;
                        ' ">" or ">=" sets only the lower end.
                        BtrvTmp.IndexNumber = BtrvTmp.KeyNumber(VetCriterios(0).Exp1, VetCriterios(1).Exp1)
                        If VetCriterios(0).Op = Operadores.opIgual Then
                            CType(BtrvTmp, BtrvTable).SetMinRangeCompositeKey(VetCriterios(0).Exp1 & "," & VetCriterios(1).Exp1, True, VetCriterios(0).Exp2, VetCriterios(1).Exp2)
                            CType(BtrvTmp, BtrvTable).SetMaxRangeCompositeKey(VetCriterios(0).Exp1 & "," & VetCriterios(1).Exp1, True, VetCriterios(0).Exp2, VetCriterios(1).Exp2)
                        ElseIf VetCriterios(0).Op = Operadores.opMenor Or VetCriterios(0).Op = Operadores.opMenorIgual Then
                            CType(BtrvTmp, BtrvTable).SetMaxRangeCompositeKey(VetCriterios(0).Exp1 & "," & VetCriterios(1).Exp1, VetCriterios(0).Op = Operadores.opMenorIgual, VetCriterios(0).Exp2, VetCriterios(1).Exp2)
                        ElseIf VetCriterios(0).Op = Operadores.opMaior Or VetCriterios(0).Op = Operadores.opMaiorIgual Then
                            CType(BtrvTmp, BtrvTable).SetMinRangeCompositeKey(VetCriterios(0).Exp1 & "," & VetCriterios(1).Exp1, VetCriterios(0).Op = Operadores.opMaiorIgual, VetCriterios(0).Exp2, VetCriterios(1).Exp2)
                        End If
                    End If
                ElseIf VetCriterios(0).IsKeyExp1 AndAlso VetCriterios(0).BooleanOp = OpBooleanos.opAnd Then
                    ' Last resort: a key field in the first criterion bounds the range by its own
                    ' operator, and an equality gives the same value at both ends.
                    BtrvTmp.IndexNumber = BtrvTmp.KeyNumber(VetCriterios(0).Exp1)
                    If VetCriterios(0).Op = Operadores.opIgual Then
                        BtrvTmp.SetRange(VetCriterios(0).Exp1, VetCriterios(0).Exp2, VetCriterios(0).Exp2)
                    ElseIf VetCriterios(0).Op = Operadores.opMenor Or VetCriterios(0).Op = Operadores.opMenorIgual Then
                        BtrvTmp.SetMaxRange(VetCriterios(0).Exp1, VetCriterios(0).Exp2, VetCriterios(0).Op = Operadores.opMenorIgual)
                    ElseIf VetCriterios(0).Op = Operadores.opMaior Or VetCriterios(0).Op = Operadores.opMaiorIgual Then
                        BtrvTmp.SetMinRange(VetCriterios(0).Exp1, VetCriterios(0).Exp2, VetCriterios(0).Op = Operadores.opMaiorIgual)
                    End If
                End If
                ' KeyNumber gives -1 when no key matched, and index 0 is used instead.
                If BtrvTmp.IndexNumber < 0 Then BtrvTmp.IndexNumber = 0
            End If
        End If
    End Sub

    Private Function PreparaInsert() As Boolean
        Dim IndexField As Integer
        For I As Integer = 0 To NItensUpdate - 1
            If VetUpdate(I).FieldName Is Nothing Then
                VetUpdate(I).FieldName = Tables(ListTables(0))(I)
                IndexField = I
            Else
                IndexField = Tables(ListTables(0)).FieldIndex(VetUpdate(I).FieldName)
            End If
            If IndexField <> -1 Then
                VetUpdate(I).FieldIndex = IndexField
            Else
                mvarErrorMessage = String.Format("INSERT: Campo '{0}' não existe na tabela '{1}'", VetUpdate(I).FieldName, ListTables(0).ToString)
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Splits the stored SET text, such as A=1,B=PRECO*2, into VetUpdate items, one per assignment,
    ''' finding each target field and marking constants. NItensUpdate ends equal to the number of
    ''' assignments.
    ''' </summary>
    Private Function PreparaUpdate() As Boolean
        Dim Exp As String, Token As String, ET As New StringBuilder, EV As New StringBuilder, TA As String
        Exp = Update
        Do While Exp <> ""
            Token = UString.GetNextToken(Exp, 0)
            TA = UString.GetNextToken(Exp)
            If TA <> "=" Then
                mvarErrorMessage = "UPDATE: '=' esperado após campo '" & Token & "'"
                Return False
            End If
            ' Expression tokens are read up to the next comma, and parenthesis tokens are dropped.
            TA = UString.GetNextToken(Exp, ",)")
            Do While TA <> "," AndAlso TA <> ""
                If TA <> "(" And TA <> ")" Then ET.Append(TA)
                TA = UString.GetNextToken(Exp, ",)")
            Loop
            '   Determinando tabela e indice do campo
            With VetUpdate(NItensUpdate)
                ' For an unqualified target, the first table in ListTables that has it is used,
                ' and TableIndex is its ListTables position. For a qualified target, Tables.Find
                ' is applied to the qualifier.
                If Token.IndexOf(".") = -1 Then
                    '   Tem apenas uma tabela
                    '   Priumeiro procura na tabela principal em depois nas demais
                    For I As Integer = 0 To ListTables.Count - 1
                        If Tables(ListTables(I).ToString).IsField(Token) Then
                            .FieldIndex = Tables(ListTables(I).ToString).FieldIndex(Token)
                            .TableIndex = I
                            .FieldName = Token
                            Exit For
                        End If
                    Next
                Else
                    '   Procura na tabela informada (<Tabela.Campo>) 
                    .TableIndex = Tables.Find(Token.Substring(0, Token.IndexOf(".")))
                    Token = Token.Substring(Token.IndexOf(".") + 1)

                    .FieldIndex = Tables(.TableIndex).FieldIndex(Token)
                    .FieldName = Token
                End If
                If .FieldIndex = -1 Then
                    mvarErrorMessage = "UPDATE: campo '" & Token & "' não é um campo válido da tabela"
                    Return False
                End If
            End With
            ' Determinando se é expressão constante (qualquer tipo de texto ou número)
            With VetUpdate(NItensUpdate)
                .Exp = ET.ToString
                ' The value is a constant when it starts with a digit, a quote, + or -, or is
                ' DEFAULT; quoted text loses its outer quotes. Anything else, such as PRECO*2, is
                ' evaluated for each record.
                If Char.IsDigit(ET.Chars(0)) OrElse ET.Chars(0) = "'" OrElse ET.Chars(0) = "+" OrElse ET.Chars(0) = "-" OrElse .Exp = "DEFAULT" Then
                    .ExpressaoConstante = True
                    If ET.Chars(0) = "'" Then .Exp = .Exp.Trim("'")
                Else
                    .ExpressaoConstante = False
                End If
            End With
            ' A non-empty TA means a comma was found: this item is counted and the rest is rebuilt
            ' as the next Exp.
            If TA <> "" Then
                NItensUpdate += 1
                TA = UString.GetNextToken(Exp)
                Do While TA <> ""
                    EV.Append(TA)
                    TA = UString.GetNextToken(Exp)
                Loop
                Exp = EV.ToString
            Else
                Exp = ""
            End If
            ET = New StringBuilder
            EV = New StringBuilder
        Loop
        NItensUpdate += 1
        Return True
    End Function

    ''' <summary>
    ''' Runs the statement through FillSchema, which also adds the columns, then adds one row per
    ''' GetNextRow for a SELECT. For INSERT, UPDATE and DELETE the rows are only drained, so Table
    ''' gets no rows. Table should not already hold columns with the same names, since FillSchema
    ''' adds them.
    ''' </summary>
    Public Sub Fill(ByVal pSQL As String, ByVal Table As DataTable)
        Dim T As Integer = System.Environment.TickCount

        FillSchema(pSQL, Table)

        ' The row buffer has one slot per DataTable column, in ListFields order.
        If NItensUpdate = 0 And Delete = "" Then
            ' SELECT = Preenchendo DataTable
            Dim Dados(Table.Columns.Count - 1) As Object
            While GetNextRow(Dados)
                Table.Rows.Add(Dados)
            End While
        Else
            Dim dados(200) As Object
            While GetNextRow(dados)
            End While
        End If
        TempoSQL = System.Environment.TickCount - T
    End Sub

    Public Sub Fill(pSQL As String, DS As DataSet)
        Dim Table As New DataTable
        Me.Fill(pSQL, Table)
        DS.Tables.Add(Table)
    End Sub

    Public Sub Fill(pSQL As String, DS As DataSet, srcTable As String)
        Dim Table As New DataTable
        Me.Fill(pSQL, Table)
        Table.TableName = srcTable
        DS.Tables.Add(Table)
    End Sub

    ''' <summary>
    ''' These wrapper overloads each fill a new DataTable and add it to a DataSet.
    ''' </summary>
    Public Function Fill(pSQL As String) As DataSet
        Dim DS As New DataSet
        Dim Table As New DataTable
        Me.Fill(pSQL, Table)
        DS.Tables.Add(Table)
        Return DS
    End Function

    ''' <summary>
    ''' Each row becomes one string of its values joined with "|". An existing list is cleared
    ''' first.
    ''' </summary>
    Public Sub Fill(ByVal pSQL As String, ByRef Linhas As List(Of String))
        Dim T As Integer = System.Environment.TickCount
        ExecuteSQL(pSQL)
        If NItensUpdate = 0 And Delete = "" Then
            ' SELECT = Preenchendo lista
            Dim Dados(ListFields.Count - 1) As Object
            If Linhas Is Nothing Then
                Linhas = New List(Of String)
            Else
                Linhas.Clear()
            End If
            While Me.GetNextRow(Dados)
                Linhas.Add(Strings.Join(Dados, "|"))
            End While
        Else
            Dim dados(200) As Object
            While GetNextRow(dados)
            End While
        End If
        TempoSQL = System.Environment.TickCount - T
    End Sub

    Public Sub Fill(ByVal pSQL As String, ByRef Linhas As System.Text.StringBuilder)
        Dim T As Integer = System.Environment.TickCount
        ExecuteSQL(pSQL)
        If NItensUpdate = 0 And Delete = "" Then
            ' SELECT = Preenchendo StringBuilder
            Dim Dados(ListFields.Count - 1) As Object
            If Linhas Is Nothing Then Linhas = New System.Text.StringBuilder
            While GetNextRow(Dados)
                ' Line feeds inside values become "<LF>", so each record takes exactly one line
                ' ended by vbLf. Unlike the list overload, this one appends to an existing builder
                ' instead of clearing it.
                Linhas.Append(Strings.Join(Dados, "|").Replace(vbLf, "<LF>") & vbLf)
            End While
        Else
            Dim dados(200) As Object
            While GetNextRow(dados)
            End While
        End If
        TempoSQL = System.Environment.TickCount - T
    End Sub

    ''' <summary>
    ''' Runs the statement and builds the DataTable columns. For a SELECT there is one column per
    ''' field, named by FieldName with the AS caption, and calculated fields are typed String.
    ''' INSERT and UPDATE get one column per assignment. Aggregates get one column per function,
    ''' typed Int32 when no type was found.
    ''' </summary>
    Public Sub FillSchema(ByVal pSQL As String, ByVal Table As DataTable)
        Dim I As Integer
        Dim Coluna As DataColumn
        Dim T As Integer = System.Environment.TickCount
        ExecuteSQL(pSQL)

        '  Preenchendo DataTable
        If FuncaoAgregada = False Then
            If NItensUpdate = 0 Then
                '  SELECT
                For I = 0 To ListFields.Count - 1
                    ' FieldName is the bare name for one table and TABLE.FIELD for several, so
                    ' column names stay distinct across joined tables.
                    If Not ListFields.Item(I).IsCalculated Then
                        Coluna = New DataColumn
                        Coluna.ColumnName = ListFields.Item(I).FieldName
                        Coluna.Caption = ListFields.Item(I).Caption
                        Coluna.AllowDBNull = True
                        Coluna.DataType = ListFields.Item(I).FieldType
                        Table.Columns.Add(Coluna)
                    Else
                        Coluna = New DataColumn
                        Coluna.ColumnName = ListFields.Item(I).FieldName
                        Coluna.Caption = ListFields.Item(I).Caption
                        Coluna.DataType = Type.GetType("System.String")
                        Table.Columns.Add(Coluna)
                    End If
                Next
            Else
                '  INSERT / UPDATE
                For I = 0 To NItensUpdate - 1
                    ' The column is named after the target field through the table's default
                    ' indexer and typed by that field.
                    Coluna = New DataColumn
                    Coluna.ColumnName = Tables.Item(VetUpdate(I).TableIndex).Item(VetUpdate(I).FieldIndex)
                    Coluna.Caption = Coluna.ColumnName
                    Coluna.DataType = Tables.Item(VetUpdate(I).TableIndex).FieldType(VetUpdate(I).FieldIndex)
                    Table.Columns.Add(Coluna)
                Next
            End If
        Else
            '  SELECT COUNT/MAX/MIN/SUM/AVG
            For I = 0 To ListFields.Count - 1
                Coluna = New DataColumn
                Coluna.ColumnName = ListFields.Item(I).FieldName
                Coluna.Caption = ListFields.Item(I).Caption
                If Not IsNothing(ListFields.Item(I).FieldType) Then
                    Coluna.DataType = ListFields.Item(I).FieldType
                Else
                    Coluna.DataType = Type.GetType("System.Int32")
                End If
                Table.Columns.Add(Coluna)
            Next
        End If
        TempoSQL = System.Environment.TickCount - T
    End Sub

    Public Function FillSchema(ByVal pSQL As String) As DataTable
        Dim tmp As New DataTable
        FillSchema(pSQL, tmp)
        Return tmp
    End Function

    Public Sub FillSchema(ByVal pSQL As String, ByVal DS As DataSet)
        Dim tmp As New DataTable
        FillSchema(pSQL, tmp)
        DS.Tables.Add(tmp)
    End Sub

    ''' <summary>
    ''' Dispatches on the first token; the helpers read the remaining tokens from SQL.
    ''' </summary>
    Private Function ParseSQL() As Boolean
        Dim T As String = UString.GetNextToken(SQL, 0)
        Select Case T
            Case "SELECT"
                Return ParseSELECT()
            Case "UPDATE"
                Return ParseUPDATE()
            Case "INSERT"
                Return ParseINSERT()
            Case "DELETE"
                Return ParseDELETE()
            Case Else
                mvarErrorMessage = "'SELECT, UPDATE, DELETE ou INSERT' esperado"
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Accepts DELETE [FROM] table [WHERE ...]. Delete keeps the table name, which marks the
    ''' statement as a DELETE elsewhere.
    ''' </summary>
    Private Function ParseDELETE() As Boolean
        Dim Token As String
        Dim Sperador As String = " ,"

        Token = UString.GetNextToken(SQL, Sperador)
        '  <FROM> <Nome da tabela>
        If Token = "" Or Token = "WHERE" Then
            mvarErrorMessage = "DELETE: <FROM> ou 'Nome da tabela' esperado."
            Return False
        ElseIf Token = "FROM" Then
            Token = UString.GetNextToken(SQL, Sperador)
        End If
        ListTables.Add(Token)
        Delete = Token

        Token = UString.GetNextToken(SQL)
        If Token = "WHERE" Then
            If ParseWHERE() = "ERRO" Then Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Accepts UPDATE t1[, t2...] SET ... [WHERE ...]. The SET part is stored in Update with its
    ''' tokens joined without spaces, for PreparaUpdate.
    ''' </summary>
    Private Function ParseUPDATE() As Boolean
        Dim Token As String, EV As New StringBuilder
        Dim Separador As String = " ,"
        '   Pegando lista de tabelas (<Tabela1> , <Tabela2>, <Tabela3>...)
        Token = UString.GetNextToken(SQL, Separador)
        Do
            ListTables.Add(Token)
            Token = UString.GetNextToken(SQL, Separador)
            If Token <> "," Then Exit Do
            Token = UString.GetNextToken(SQL, Separador)
        Loop
        If ListTables.Count = 0 Then
            mvarErrorMessage = "UPDATE: Lista de tabelas esperada."
            Return False
        ElseIf Token <> "SET" Then
            mvarErrorMessage = "UPDATE: 'SET' esperado."
            Return False
        Else
            '   Gravando campos e expressões do SET
            Token = UString.GetNextToken(SQL)
            ' Tokens are joined without separators, so SET A = 1, B = 2 is stored as A=1,B=2.
            Do Until Token = "WHERE" Or Token = ""
                EV.Append(Token)
                Token = UString.GetNextToken(SQL)
            Loop
            Update = EV.ToString
            If Token = "WHERE" Then
                If ParseWHERE() = "ERRO" Then Return False
            End If
            Return True
        End If
    End Function

    ''' <summary>
    ''' Accepts INSERT [INTO] table [WITH] [(fields)] VALUES (values). With a field list, VetUpdate
    ''' receives the names first and the value count must match. Without one, values map to the
    ''' table's fields by position.
    ''' </summary>
    Private Function ParseINSERT() As Boolean
        Dim sVar As New StringBuilder, Token As String, Separador As String = " ,"
        Dim VetCampos(200) As String, I, J As Integer, Lista As String
        '   Pulando INTO 
        Token = UString.GetNextToken(SQL, Separador)
        '   Pegando lista de tabelas (<Tabela1> , <Tabela2>, <Tabela3>...)
        If Token = "INTO" Then Token = UString.GetNextToken(SQL, Separador)
        ListTables.Add(Token)
        If ListTables.Count = 0 Then
            mvarErrorMessage = "INSERT: Nome da tabela esperado"
            Return False
        Else
            '  Gravando campos lista de campos do INSERT 
            Token = UString.GetNextToken(SQL)
            If Token = "WITH" Then Token = UString.GetNextToken(SQL)
            '   Tratando se foi informado a lista de campos
            If Token <> "VALUES" Then
                ' The field list is read as one token, its parentheses trimmed and the rest split
                ' on commas.
                Token = Token.Trim("(", ")")
                VetCampos = Token.Split(",")
                '   Campos informados para o inser, criando estrutura VetUpdate com nome dos campos
                NItensUpdate = VetCampos.Length
                For I = 0 To NItensUpdate - 1
                    VetUpdate(I).FieldName = VetCampos(I).Trim.ToUpper
                    VetUpdate(I).TableIndex = 0
                Next
                Token = UString.GetNextToken(SQL)
            End If
        End If
        If Token <> "VALUES" Then
            mvarErrorMessage = "INSERT: 'VALUES' + lista de valores esperado"
            Return False
        Else
            '  Pegando valores do INSERT
            Token = UString.GetNextToken(SQL)
            Lista = Token.Trim("(", ")")
            Dim SJ As Integer = 0
            ' Values are read between commas and stripped of spaces and quotes, so (1, 'ABC')
            ' gives 1 and ABC.
            Token = UString.GetNextToken(Lista, SJ, 0)
            J = 0
            Do While Token <> ""
                If Token <> "," Then
                    VetCampos(J) = Token.Trim(" ", "'")
                    J += 1
                End If
                Token = UString.GetNextToken(Lista, ",")
            Loop
            ' A count mismatch is an error only when a field list was given. All values are stored
            ' as constant strings.
            If NItensUpdate <> J And NItensUpdate <> 0 Then
                mvarErrorMessage = "INSERT: Número de valores informados na INSERT é diferente do número de campos"
                Return False
            Else
                If NItensUpdate <> 0 Then
                    For I = 0 To J - 1
                        VetUpdate(I).Exp = VetCampos(I).Trim(" ", "'")
                        VetUpdate(I).ExpressaoConstante = True
                    Next
                Else
                    For I = 0 To J - 1
                        VetUpdate(I).Exp = VetCampos(I).Trim(" ", "'")
                        VetUpdate(I).FieldIndex = I
                        VetUpdate(I).FieldName = Nothing
                        VetUpdate(I).TableIndex = 0
                        VetUpdate(I).ExpressaoConstante = True
                    Next
                    NItensUpdate = J
                End If
                ' Marks the statement as an INSERT for Execute.
                Insert = "Ok"
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' Reads TOP, the select list with optional AS captions, the FROM list with optional table
    ''' aliases, then JOIN, WHERE, and ORDER BY or GROUP BY, in that order. It fills ListFields,
    ''' ListTables and ListAliasTables and returns False with ErrorMessage on unexpected text.
    ''' </summary>
    Private Function ParseSELECT() As Boolean
        Dim PosTop As Integer, PosPonto As Integer, Token As String, E As String, EC As Integer
        Dim sCampo As New StringBuilder
        Dim NomeCampo As String, Separador As String = " ,"
        '   Pegando lista de campos
        Token = UString.GetNextToken(SQL)
        ' SELECT TOP 10 gives MaxRecordsToReturn 10. Val yields 0 for non-numeric text, which
        ' means no limit.
        If Token = "TOP" Then
            Token = UString.GetNextToken(SQL)
            MaxRecordsToReturn = Val(Token)
            Token = UString.GetNextToken(SQL)
        Else
            MaxRecordsToReturn = 0
        End If

        Do Until Token = "FROM" Or Token = ""
            '   Tratando campos calculados
            If Token = "," Then Token = UString.GetNextToken(SQL)
            sCampo.Append(Token)
            Token = UString.GetNextToken(SQL)
            ' A select item is all tokens up to a comma, AS or FROM, joined without spaces.
            Do Until Token = "," Or Token = "AS" Or Token = "FROM" Or Token = ""
                sCampo.Append(Token)
                Token = UString.GetNextToken(SQL)
            Loop
            E = sCampo.ToString
            sCampo.Remove(0, sCampo.Length)
            ' An arithmetic sign makes the whole item one calculated field. Otherwise NAME(ARG) is
            ' stored as FieldName NAME with Parameter ARG, so MAX(PRECO) gives MAX and PRECO.
            If E.IndexOfAny("+-*/") <> -1 Then
                ' Campo Calculado
                PosPonto = ListFields.Add(E)
                ListFields(PosPonto).IsCalculated = True
            Else
                EC = E.IndexOf("(")
                If EC <> -1 Then
                    PosPonto = ListFields.Add(E.Substring(0, EC))
                    ListFields.Item(PosPonto).Parameter = E.Substring(EC + 1).TrimEnd(")")
                Else
                    PosPonto = ListFields.Add(E)
                End If
            End If
            ' Verificando se possui Alias
            If Token = "AS" Then
                ' The AS name becomes the Caption, while FieldName keeps the source name.
                Token = UString.GetNextToken(SQL)
                ListFields.Item(PosPonto).Caption = Token
                Token = UString.GetNextToken(SQL)
            Else
                ' Se não possui alias, Caption = FieldName
                ListFields.Item(PosPonto).Caption = ListFields.Item(PosPonto).FieldName
            End If
        Loop
        '   Tratando lista de Tabelas
        If ListFields.Count = 0 Then
            mvarErrorMessage = "Lista de campos esperada."
            Return False
        Else
            '   Pegando lista de tabelas (<Tabela1> AS <Apelido> , <Tabela2> ....)
            Token = UString.GetNextToken(SQL, Separador)
            ' The table list holds names, each optionally followed by AS and an alias, separated
            ' by commas. Any other token ends the list.
            Do
                ListTables.Add(Token)
                NomeCampo = Token
                Token = UString.GetNextToken(SQL, Separador)
                If Token <> "," Then
                    If Token <> "AS" Then
                        Exit Do
                    Else
                        '   Pega Alias e o nome verdadeiro da tabela no mesmo campo ("alias=tabela")
                        Token = UString.GetNextToken(SQL, Separador)
                        ' FROM CLI AS C records C for CLI in ListAliasTables and adds "C=CLI" to
                        ' ListTables after CLI.
                        ListAliasTables.Add(Token, NomeCampo)
                        ListTables.Add(Token & "=" & NomeCampo)
                        Token = UString.GetNextToken(SQL, Separador)
                        If Token <> "," Then Exit Do
                    End If
                Else
                    Token = UString.GetNextToken(SQL, Separador)
                End If
            Loop
            If ListTables.Count = 0 Then
                mvarErrorMessage = "Lista de tabelas esperada."
                Return False
            Else
                '   Tratando JOIN/INNER/OUTER/LEFT/RIGHT que a tabela esteja aberta
                If Token = "JOIN" Or Token = "INNER" Or Token = "OUTER" Or Token = "LEFT" Or Token = "RIGHT" Then
                    ' ParseJOIN returns the keyword that follows the joins, or "ERRO".
                    Token = ParseJOIN(Token)
                    If Token = "ERRO" Then Return False
                End If
                '   Tratando WHERE
                If Token = "WHERE" Then Token = ParseWHERE()

                ' ORDER BY and GROUP BY each take every remaining token, so whichever comes first
                ' must be the last clause, and the two cannot be combined.
                If Token = "ORDER" Then
                    Return ParseORDERBY()
                ElseIf Token = "GROUP" Then
                    Return ParseGROUPBY()
                ElseIf Token = "ERRO" Then
                    Return False
                ElseIf Token <> "" Then
                    mvarErrorMessage = "'WHERE, ORDER BY ou GROUP BY' esperado"
                    Return False
                Else
                    Return True
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Rebuilds the WHERE text into Where up to ORDER, GROUP or the end of the text. It returns the
    ''' token that stopped it, or "ERRO". Subqueries are run and replaced by their values, and
    ''' BETWEEN is expanded. An empty WHERE is an error.
    ''' </summary>
    Private Function ParseWHERE() As String
        Dim Token As String, sWhere As New StringBuilder
        Dim Campo As String = ""
        Dim II As Integer
        Token = UString.GetNextToken(SQL)
        Do While Token <> "ORDER" And Token <> "GROUP" And Token <> ""
            ' A "(SELECT ...)" token runs as its own query. Its first-column values, joined with
            ' commas, become a list after IN, or a single quoted constant anywhere else. A
            ' subquery with no rows adds nothing.
            If Token(0) = "(" AndAlso Token.Length > 7 AndAlso Token.Substring(0, 7) = "(SELECT" Then
                Dim SubQueryResult As String
                SubQueryResult = ExecutaSelectRecursiva(Token.Trim("(", ")"))
                If SubQueryResult <> "" Then
                    If Campo = "IN" Then
                        sWhere.Append("(" & SubQueryResult & ")")
                    Else
                        sWhere.Append("'" & SubQueryResult & "'")
                    End If
                End If
                Token = UString.GetNextToken(SQL, II)
            Else
                If Token <> "," Then
                    If Token <> "(" Then
                        If Token <> ")" Then
                            ' BETWEEN repeats the previous token as the field, so QTD BETWEEN 1
                            ' AND 5 becomes QTD >=1 AND QTD<=5. The left side must therefore be a
                            ' single token.
                            If Token = "BETWEEN" Then
                                '   É uma expressão BETWEEN x AND y
                                '   1. Adiciona >= ao where
                                sWhere.Append(">=")
                                '   2. Pega o conteúdo do X
                                Token = UString.GetNextToken(SQL, II, -1)

                                sWhere.Append(Token)
                                Token = UString.GetNextToken(SQL, II, -1)
                                If Token <> "AND" Then
                                    mvarErrorMessage = "BETWEEN: 'AND' esperado entre os limites"
                                    Return "ERRO"
                                Else
                                    sWhere.Append(" AND ")
                                    sWhere.Append(Campo)
                                    sWhere.Append("<=")
                                    Token = UString.GetNextToken(SQL, II, -1)
                                    sWhere.Append(Token)
                                End If
                            Else
                                sWhere.Append(Token)
                                sWhere.Append(" ")
                            End If
                        Else
                            sWhere.Append(Token)
                        End If
                    Else
                        sWhere.Append(Token)
                    End If
                Else
                    sWhere.Append(Token)
                End If
                ' Campo keeps the last token, for the IN and BETWEEN handling above.
                Campo = Token
                Token = UString.GetNextToken(SQL, II, -1)
            End If
        Loop
        Where = sWhere.ToString
        If Where = "" Then
            mvarErrorMessage = "Lista de critérios esperado."
            Return "ERRO"
        End If
        Return Token
    End Function

    ''' <summary>
    ''' Collects the ORDER BY fields up to the end of the text. DESC anywhere in the list sets
    ''' descending order for the whole scan, not for one field.
    ''' </summary>
    Private Function ParseORDERBY() As Boolean
        Dim Token As String
        Token = UString.GetNextToken(SQL)
        If Token <> "BY" Then
            mvarErrorMessage = "'BY' esperado"
            Return False
        Else
            OrderByDescending = False
            OrderBy = New ArrayList
            Do
                Token = UString.GetNextToken(SQL)
                If Token = "," Then Token = UString.GetNextToken(SQL)
                If Token <> "" Then
                    If Token = "DESC" Then
                        OrderByDescending = True
                    Else
                        OrderBy.Add(Token.ToUpper)
                    End If
                End If
            Loop Until Token = ""
            Return True
        End If
    End Function

    ''' <summary>
    ''' Collects the GROUP BY names into GroupBy up to the end of the text.
    ''' </summary>
    Private Function ParseGROUPBY() As Boolean
        Dim Token As String
        Token = UString.GetNextToken(SQL)
        If Token <> "BY" Then
            mvarErrorMessage = "'BY' esperado (GROUP BY)"
            Return False
        Else
            GroupBy = New ArrayList
            Do
                Token = UString.GetNextToken(SQL)
                If Token = "," Then Token = UString.GetNextToken(SQL)
                If Token <> "" Then
                    GroupBy.Add(Token)
                End If
            Loop Until Token = ""
            Return True
        End If
    End Function

    ''' <summary>
    ''' Reads one or more JOIN clauses into Join, starting from the keyword that triggered it, and
    ''' returns the keyword after them. Omitted kinds default to LEFT and INNER. The JOIN keyword
    ''' itself is consumed by the read just before the table name. INNER JOIN B ON A.X = B.Y is
    ''' stored as "LEFT INNER |B|A.X|B.Y".
    ''' </summary>
    Private Function ParseJOIN(ByVal Token As String) As String
        Dim E As String = Token
        Do While E <> "ORDER" And E <> "GROUP" And E <> "WHERE" And E <> ""
            Dim Expressao As New StringBuilder
            '   Determinando que tipo de JOIN foi utilizado [left|rigth] [inner|outter]
            If E = "LEFT" Or E = "RIGHT" Then
                Expressao.Append(E & " ")
                E = UString.GetNextToken(SQL)
            Else
                Expressao.Append("LEFT ")
            End If
            If E = "INNER" Or E = "OUTER" Then
                Expressao.Append(E & " ")
                E = UString.GetNextToken(SQL)
            Else
                Expressao.Append("INNER ")
            End If
            '   Pegando tablea e acrescentando ao vetor JOIN
            E = UString.GetNextToken(SQL)
            If E = "ON" Then
                mvarErrorMessage = "JOIN: Nome da tabela esperado após 'JOIN'."
                Return "ERRO"
            Else
                Expressao.Append("|" & E)
                ListTables.Add(E)
                E = UString.GetNextToken(SQL)
                If E <> "ON" Then
                    mvarErrorMessage = "JOIN: 'ON' esperado."
                    Return "ERRO"
                End If
                E = UString.GetNextToken(SQL)
                Expressao.Append("|" & E)
                E = UString.GetNextToken(SQL)
                If E <> "=" Then
                    mvarErrorMessage = "JOIN INVÁLIDO: '[INNER|OUTER] JOIN <Tabela> ON <Tabela1.Campo> = <Tabela2.Campo>' esperado."
                    Return "ERRO"
                Else
                    E = UString.GetNextToken(SQL)
                    Expressao.Append("|" & E)

                End If
            End If
            Join.Add(Expressao.ToString)
            E = UString.GetNextToken(SQL)
        Loop
        If Join.Count = 0 Then
            mvarErrorMessage = "JOIN INVÁLIDO: '[INNER|OUTER] JOIN <Tabela> ON <Tabela1.Campo> = <Tabela2.Campo>' esperado."
            Return "ERRO"
        End If
        Return E
    End Function

    ''' <summary>
    ''' Runs a subquery on a new BtrvQuery that shares this registry. It returns the first-column
    ''' values joined with commas, or "" when there are no rows. VetResultados has slots 0 to 100,
    ''' so up to 101 values fit.
    ''' </summary>
    Private Function ExecutaSelectRecursiva(ByVal Query As String) As String
        Dim Qry As New BtrvQuery
        Dim Row(50) As Object
        Dim VetResultados(100) As String
        Dim ICount As Integer = 0
        Qry.TableInfo = TableInfo
        Qry.ExecuteSQL(Query)
        Do While Qry.GetNextRow(Row)
            VetResultados(ICount) = Row(0).ToString
            ICount += 1
        Loop
        Qry.Dispose()
        If ICount > 0 Then
            ReDim Preserve VetResultados(ICount - 1)
            Return String.Join(",", VetResultados)
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Produces the next result row into Row and returns False when there is none. Each call reads
    ''' or writes one record. Row needs a slot for each result field or assignment.
    ''' </summary>
    Public Function GetNextRow(ByRef Row() As Object) As Boolean
        Try
            Select Case TipoSQL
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
                Case Else
                    Return False
            End Select
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    '   Executa SELECT FIELD1,FIELD2,FIELD3 FROM TABLE1 WHERE <expressão_lógica>
    Private Function ExecutaSelectSimples(ByVal Row() As Object) As Boolean
        ' Takes the next matching record of the main table. Stored fields are copied by index, and
        ' calculated fields are evaluated through EvalWhere against that record.
        If NextRow(MainTable, MainTableIndex) Then
            mvarRowsAffected += 1

            If MostrarTodosCampos Then
                MainTable.GetFieldValues(Row)
            Else
                For I As Integer = 0 To ListFields.Count - 1
                    If ListFields(I).IsCalculated = False Then
                        Row(I) = MainTable.FieldValue(ListFields(I).FieldIndex)
                    Else
                        If ListFields.Item(I).Parameter = "" Then
                            Row(I) = EvalWhere.Eval(ListFields(I).FieldName)
                        Else
                            Row(I) = EvalWhere.Eval(ListFields(I).FieldName & "(" & ListFields.Item(I).Parameter & ")")
                        End If
                    End If
                Next
            End If
            ' RowsAffected is counted before the limit check, so with TOP 2 the third call reads a
            ' third record, counts 3 and returns False.
            If MaxRecordsToReturn = 0 OrElse mvarRowsAffected <= MaxRecordsToReturn Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
    '   Executa SELECT = [FIELD1, FIELD2, FIELD3...] FROM TABLE1 JOIN TABLE2 ON FIELD_KEY_TABLE3 = FIELD_KEY_TABLE3 [WHERE <expressão_lógica>]
    Private Function ExecutaJoin(ByVal Row() As Object) As Boolean
' Restart point. When a joined record fails the WHERE, the main-table record is dropped and
' control jumps back here for the next one.
Loop1:
        If NextRow(MainTable, MainTableIndex) Then
            Dim J As Integer
            Dim BtrvTmp As IBtrvTable

            For J = 0 To Join.Count - 1
                BtrvTmp = Tables(VetJoin(J).Exp1TableIndex)
                If BtrvTmp.IsOpen = False Then BtrvTmp.Open()
                BtrvTmp.IndexNumber = VetJoin(J).Exp1KeyIndex
                ' Each joined table is positioned by seeking its key for the main record's value.
                ' When there is no match, its fields are cleared and the main row is still
                ' returned.
                If BtrvTmp.Seek("=", MainTable.FieldValue(VetJoin(J).Exp2FieldIndex)) <> 0 Then
                    BtrvTmp.Clear()
                Else
                    ' On a match, the WHERE criteria belonging to the joined table are checked
                    ' against its record.
                    If RowIsValid(VetJoin(J).Exp1TableIndex) = False Then
                        GoTo Loop1
                    End If
                End If
            Next
            mvarRowsAffected += 1
            '   Linha de saída contém o mesmo conjunto de campos da Primeira tabela, depois da segunda tabela 
            If MostrarTodosCampos Then
                ' With "*", the row holds every field of the first table, then every field of the
                ' next, in ListTables order, as far as Row has room (a filled table has columns for
                ' the first table only). A field whose read throws becomes Nothing.
                Dim idx As Integer = 0
                For I As Integer = 0 To ListTables.Count - 1
                    Dim IdxTmp As Integer = Tables.Find(ListTables(I))
                    For J = 0 To Tables.Item(IdxTmp).FieldCount - 1
                        If idx > Row.Length - 1 Then Exit For
                        Try
                            Row(idx) = Tables(IdxTmp).FieldValue(J)
                        Catch ex As Exception
                            Row(idx) = Nothing
                        End Try
                        idx += 1
                    Next
                Next
            Else
                For I As Integer = 0 To ListFields.Count - 1
                    If ListFields(I).IsCalculated = False Then
                        Try
                            Row(I) = Tables(ListFields(I).TableIndex).FieldValue(ListFields(I).FieldIndex)
                        Catch ex As Exception
                            Row(I) = Nothing
                        End Try
                    Else
                        If ListFields.Item(I).Parameter = "" Then
                            Row(I) = EvalWhere.Eval(ListFields(I).FieldName)
                        Else
                            Row(I) = EvalWhere.Eval(ListFields(I).FieldName & "(" & ListFields.Item(I).Parameter & ")")
                        End If
                    End If
                Next
            End If
            If MaxRecordsToReturn = 0 OrElse mvarRowsAffected <= MaxRecordsToReturn Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
    '   Executa SELECT = MAX([FIELD1, FIELD2, FIELD3...]), MAX([FIELD1, FIELD2, FIELD3...]), MIN([FIELD1, FIELD2, FIELD3...])... 
    '   FROM TABLE1 [WHERE <expressão_lógica> | 
    Private Function ExecutaSelectFuncaoAgregada(ByVal Row() As Object) As Boolean
        ' Static Resp makes this a two-call cycle per instance. The first call scans every
        ' matching main-table record and returns one row; the next call returns False and resets
        ' the flag. A new ExecuteSQL (NewQuery set) scans again even when that call never came, as
        ' after ExecuteScalar. Criteria are checked with the main table's index.
        Static Resp As Boolean = False
        Dim I As Integer, IndexParen As Integer, NomeCampo As String, BtrvTmp As IBtrvTable
        '   Verifica se já encontrou todos os dados na primeira iteração
        If Resp AndAlso Not NewQuery Then
            '   Resultado é uma linha com todos os valores
            Resp = False
            Return False
        Else
            ' There is one accumulator per select item. MAX starts at Double.MinValue and MIN at
            ' Double.MaxValue, so with no matching record those are the values returned.
            Dim VetMAX(ListFields.Count - 1), VetMIN(ListFields.Count - 1), VetSUM(ListFields.Count - 1) As Double
            BtrvTmp = Tables(ListTables(0))
            For I = 0 To ListFields.Count - 1
                VetMAX(I) = Double.MinValue : VetMIN(I) = Double.MaxValue
            Next
            vCOUNT = 0
            '   Vai para todas as linhas que atendam os requisitos da query e calcula MAX/MIN/COUNT/AVG
            While NextRow(BtrvTmp, MainTableIndex)
                vCOUNT += 1
                mvarRowsAffected += 1
                '   Trata instruçoes SELECT COUNT / MIN / MAX
                For I = 0 To ListFields.Count - 1
                    NomeCampo = ListFields(I).FieldName
                    Select Case NomeCampo
                        Case "MAX"
                            If BtrvTmp.FieldValue(ListFields(I).Parameter) > VetMAX(I) Then
                                VetMAX(I) = BtrvTmp.FieldValue(ListFields(I).Parameter)
                            End If
                        Case "MIN"
                            If BtrvTmp.FieldValue(ListFields(I).Parameter) < VetMIN(I) Then
                                VetMIN(I) = BtrvTmp.FieldValue(ListFields(I).Parameter)
                            End If
                        Case "AVG"
                            VetSUM(I) += BtrvTmp.FieldValue(ListFields(I).Parameter)
                        Case "SUM"
                            VetSUM(I) += BtrvTmp.FieldValue(ListFields(I).Parameter)
                    End Select
                Next
            End While
            I = 0
            '   Retornando como linha de saída o resultado de MAX/MIN/COUNT/AVG
            For I = 0 To ListFields.Count - 1
                NomeCampo = ListFields(I).FieldName
                IndexParen = NomeCampo.IndexOf("(")
                If IndexParen <> -1 Then NomeCampo = NomeCampo.Substring(0, IndexParen)
                Select Case NomeCampo
                    Case "COUNT"
                        Row(I) = vCOUNT
                    Case "MAX"
                        Row(I) = VetMAX(I)
                    Case "MIN"
                        Row(I) = VetMIN(I)
                    Case "AVG"
                        ' AVG divides the sum by the count: values 2, 4 and 9 give 15 / 3 = 5.
                        ' With no records this is 0 / 0 in Double arithmetic, which is NaN.
                        Row(I) = VetSUM(I) / vCOUNT
                    Case "SUM"
                        Row(I) = VetSUM(I)
                End Select
            Next
            Resp = True
            Return True
        End If
    End Function
    '   Executa DELETE FROM TABLE1 [WHERE <expressão_lógica>]
    Private Function ExecutaDelete(ByVal Row() As Object) As Boolean
        ' Deletes the current matching record on each call. RowsAffected counts only deletes that
        ' return status 0, and the scan continues either way.
        Dim Btrv As IBtrvTable = Tables(ListTables(0))
        If NextRow(Btrv, MainTableIndex) Then
            If Btrv.Delete = 0 Then
                mvarRowsAffected += 1
            End If
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Applies every assignment to the current matching record, then writes it back. Row receives
    ''' the new values in assignment order, and only status 0 counts as affected.
    ''' </summary>
    Private Function ExecutaUpdate(ByVal Row() As Object) As Boolean
        Dim Btrv As IBtrvTable = Tables(ListTables(0))
        If NextRow(Btrv, MainTableIndex) Then
            '   Atualiza todos os registros encontrados com as expressões da SQL
            For I As Integer = 0 To NItensUpdate - 1
                If VetUpdate(I).ExpressaoConstante Then
                    '  Valor Constante (nâo precisa ser interpretado)
                    If VetUpdate(I).Exp <> "DEFAULT" Then
                        Row(I) = VetUpdate(I).Exp
                    Else
                        ' DEFAULT writes back the field's current value, leaving it as it was.
                        Row(I) = Btrv.FieldValue(VetUpdate(I).FieldIndex)
                    End If
                Else
                    '  Necessita de interpretação
                    Row(I) = EvalWhere.Eval(VetUpdate(I).Exp)
                End If
                Btrv.FieldValue(VetUpdate(I).FieldIndex) = Row(I)
            Next
            If Btrv.Update = 0 Then
                mvarRowsAffected += 1
            End If
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Inserts one record from the VetUpdate values. It returns False even on success, so a
    ''' GetNextRow loop ends after one insert. On success Row holds the stored values.
    ''' </summary>
    Private Function ExecutaINSERT(ByVal Row() As Object) As Boolean
        ' Executa INSERT INTO TABLE1 (VALUES) = [EXPRESSAO_1, EXPRESSAO_2, EXPRESSAO_3...]
        Static Inserido As Boolean = False
        Dim Btrv As IBtrvTable = Tables(ListTables(0))

        If Btrv.IsOpen = False Then Btrv.Open()
        ' The record buffer is cleared first, so fields not named in the INSERT keep their cleared
        ' values.
        Btrv.Clear()

        For I As Integer = 0 To NItensUpdate - 1
            If VetUpdate(I).ExpressaoConstante = True Then
                Btrv.FieldValue(VetUpdate(I).FieldIndex) = VetUpdate(I).Exp
            Else
                Btrv.FieldValue(VetUpdate(I).FieldIndex) = EvalWhere.Eval(VetUpdate(I).Exp)
            End If
        Next

        Try
            If Btrv.Insert() = 0 Then
                For I As Integer = 0 To NItensUpdate - 1
                    Row(I) = Btrv.FieldValue(VetUpdate(I).FieldIndex)
                Next
                mvarRowsAffected = 1
            Else
                mvarRowsAffected = 0
                mvarErrorMessage = "erro #" & Btrv.LastError.ToString
                ' This ArgumentException is caught just below and thrown again with the longer
                ' message "INSERT: erro ao inserir registro - erro #N", where N is LastError.
                Throw New ArgumentException(mvarErrorMessage)
            End If
        Catch ex As Exception
            mvarRowsAffected = 0
            mvarErrorMessage = "INSERT: erro ao inserir registro - " & ex.Message
            Throw New ArgumentException(mvarErrorMessage)
        End Try
        Inserido = True
        Return False
    End Function

    ''' <summary>
    ''' Moves Btrv to its next record that passes the WHERE and returns True, or False at the end.
    ''' The first call after ExecuteSQL, or on a closed table, positions at the first record, or at
    ''' the last when DESC was given. Later calls step forward, or back for DESC.
    ''' </summary>
    Private Function NextRow(ByVal Btrv As IBtrvTable, ByVal TableIndex As Integer) As Boolean
        If Btrv.IsOpen = False Then
            St = Btrv.Open()
            If St = 0 Then
                If Not OrderByDescending Then
                    St = Btrv.MoveFirst
                Else
                    St = Btrv.MoveLast
                End If
            End If
            NewQuery = False
        ElseIf NewQuery Then
            If Not OrderByDescending Then
                St = Btrv.MoveFirst
            Else
                St = Btrv.MoveLast
            End If
            NewQuery = False
        Else
            If Not OrderByDescending Then
                St = Btrv.MoveNext
            Else
                St = Btrv.MovePrevious
            End If
        End If
        mvarRowsReaded += 1
        ' Records rejected by RowIsValid are skipped in the same direction, and each one still
        ' counts in RowsReaded.
        Do While St = 0 AndAlso Btrv.EOF = False AndAlso RowIsValid(TableIndex) = False
            If Not OrderByDescending Then
                St = Btrv.MoveNext
            Else
                St = Btrv.MovePrevious
            End If
            mvarRowsReaded += 1
        Loop
        ' Either a non-zero status or EOF ends the scan.
        Return Btrv.EOF = False And St = 0
    End Function

    ''' <summary>
    ''' With no criteria, every record passes.
    ''' </summary>
    Private Function RowIsValid(ByVal TableIndex As Integer) As Boolean
        If NCriterios = 0 Then Return True Else Return AvaliaExpressaoLogica(TableIndex)
    End Function

    ''' <summary>
    ''' Evaluates the parsed WHERE for the current record of one table. It runs strictly left to
    ''' right, with no operator precedence and no grouping, because OtimizaCriterios has already
    ''' dropped the parentheses. For A = 1 OR B = 2 AND C = 3 the result is ((A = 1) Or (B = 2)) And
    ''' (C = 3). A criterion whose first operand belongs to another table is skipped: it sets Resp
    ''' to True and takes no part in the AND/OR chain. The chain of this table's own criteria is
    ''' returned, True when it has none.
    ''' </summary>
    Private Function AvaliaExpressaoLogica(ByVal TableIndex As Integer) As Boolean
        RespAnterior = True
        For I = 0 To NCriterios - 1
            ' Retornar true caso a expressão ja tenha sido processada (não trata o <Tabela2.Campo> = nulo
            If VetCriterios(I).Exp1TableIndex <> TableIndex Then
                Resp = True
            Else
                If VetCriterios(I).IsFieldExp1 Then
                    ' Primeiro caso - <Campo>  [operadores] [<constante> | <expressão_1> + <expressão_2> | <Campo_2>]
                    If VetCriterios(I).IsConstantExp2 Then
                        ' Segundo caso - <Campo> [=|<|>|<=|>=|<>] <constante>
                        Select Case VetCriterios(I).Op
                            Case Operadores.opIgual
                                ' The field value and the Exp2 text are compared with Visual
                                ' Basic's late-bound Object comparison.
                                Resp = Tables(VetCriterios(I).Exp1TableIndex).FieldValue(VetCriterios(I).Exp1FieldIndex) = VetCriterios(I).Exp2
                            Case Operadores.opMenor
                                Resp = Tables(VetCriterios(I).Exp1TableIndex).FieldValue(VetCriterios(I).Exp1FieldIndex) < VetCriterios(I).Exp2
                            Case Operadores.opMenorIgual
                                Resp = Tables(VetCriterios(I).Exp1TableIndex).FieldValue(VetCriterios(I).Exp1FieldIndex) <= VetCriterios(I).Exp2
                            Case Operadores.opMaior
                                Resp = Tables(VetCriterios(I).Exp1TableIndex).FieldValue(VetCriterios(I).Exp1FieldIndex) > VetCriterios(I).Exp2
                            Case Operadores.opMaiorIgual
                                Resp = Tables(VetCriterios(I).Exp1TableIndex).FieldValue(VetCriterios(I).Exp1FieldIndex) >= VetCriterios(I).Exp2
                            Case Operadores.opDiferente
                                Resp = Tables(VetCriterios(I).Exp1TableIndex).FieldValue(VetCriterios(I).Exp1FieldIndex) <> VetCriterios(I).Exp2
                            Case Operadores.opLike
                                ' SQL % becomes the Like wildcard *, so 'AB%' matches any value
                                ' that starts with AB. Other SQL wildcards reach Like unchanged.
                                Resp = Tables(VetCriterios(I).Exp1TableIndex).FieldValue(VetCriterios(I).Exp1FieldIndex) Like VetCriterios(I).Exp2.Replace("%", "*")
                            ' IN looks up the field value as a key among the listed values, so the
                            ' match is on exact text.
                            Case Operadores.opIn
                                '  IN ('A', 'B', 'C')
                                Resp = VetCriterios(I).ListaValores.ContainsKey(Tables(VetCriterios(I).Exp1TableIndex).FieldValue(VetCriterios(I).Exp1FieldIndex))
                        End Select
                    Else
                        'Terceiro caso - <Campo> [=|<|>|<=|>=|<>] [expressão_1 + expressão_2]
                        Select Case VetCriterios(I).Op
                            Case Operadores.opIgual
                                ' When the right side is not a constant, EvalWhere evaluates Exp2
                                ' for each record, so it can name fields of any listed table.
                                Resp = Tables(VetCriterios(I).Exp1TableIndex).FieldValue(VetCriterios(I).Exp1FieldIndex) = EvalWhere.Eval(VetCriterios(I).Exp2)
                            Case Operadores.opMenor
                                Resp = Tables(VetCriterios(I).Exp1TableIndex).FieldValue(VetCriterios(I).Exp1FieldIndex) < EvalWhere.Eval(VetCriterios(I).Exp2)
                            Case Operadores.opMenorIgual
                                Resp = Tables(VetCriterios(I).Exp1TableIndex).FieldValue(VetCriterios(I).Exp1FieldIndex) <= EvalWhere.Eval(VetCriterios(I).Exp2)
                            Case Operadores.opMaior
                                Resp = Tables(VetCriterios(I).Exp1TableIndex).FieldValue(VetCriterios(I).Exp1FieldIndex) > EvalWhere.Eval(VetCriterios(I).Exp2)
                            Case Operadores.opMaiorIgual
                                Resp = Tables(VetCriterios(I).Exp1TableIndex).FieldValue(VetCriterios(I).Exp1FieldIndex) >= EvalWhere.Eval(VetCriterios(I).Exp2)
                            Case Operadores.opDiferente
                                Resp = Tables(VetCriterios(I).Exp1TableIndex).FieldValue(VetCriterios(I).Exp1FieldIndex) <> EvalWhere.Eval(VetCriterios(I).Exp2)
                            Case Operadores.opLike
                                Resp = Tables(VetCriterios(I).Exp1TableIndex).FieldValue(VetCriterios(I).Exp1FieldIndex) Like EvalWhere.Eval(VetCriterios(I).Exp2.Replace("%", "*"))
                        End Select
                    End If
                ElseIf VetCriterios(I).IsConstantExp2 Then
                    ' Comparação entre funções e constantes
                    Select Case VetCriterios(I).Op
                        Case Operadores.opIgual
                            ' The left side is an expression, such as a function or a calculation,
                            ' evaluated for each record and compared with the constant text.
                            Resp = EvalWhere.Eval(VetCriterios(I).Exp1) = VetCriterios(I).Exp2
                        Case Operadores.opMenor
                            Resp = EvalWhere.Eval(VetCriterios(I).Exp1) < VetCriterios(I).Exp2
                        Case Operadores.opMenorIgual
                            Resp = EvalWhere.Eval(VetCriterios(I).Exp1) <= VetCriterios(I).Exp2
                        Case Operadores.opMaior
                            Resp = EvalWhere.Eval(VetCriterios(I).Exp1) > VetCriterios(I).Exp2
                        Case Operadores.opMaiorIgual
                            Resp = EvalWhere.Eval(VetCriterios(I).Exp1) >= VetCriterios(I).Exp2
                        Case Operadores.opDiferente
                            Resp = EvalWhere.Eval(VetCriterios(I).Exp1) <> VetCriterios(I).Exp2
                        Case Operadores.opLike
                            Resp = EvalWhere.Eval(VetCriterios(I).Exp1) Like VetCriterios(I).Exp2.Replace("%", "*")
                    End Select
                Else
                    ' Funções nos dois lados da expressão
                    Select Case VetCriterios(I).Op
                        Case Operadores.opIgual
                            Resp = EvalWhere.Eval(VetCriterios(I).Exp1) = EvalWhere.Eval(VetCriterios(I).Exp2)
                        Case Operadores.opMenor
                            Resp = EvalWhere.Eval(VetCriterios(I).Exp1) < EvalWhere.Eval(VetCriterios(I).Exp2)
                        Case Operadores.opMenorIgual
                            Resp = EvalWhere.Eval(VetCriterios(I).Exp1) <= EvalWhere.Eval(VetCriterios(I).Exp2)
                        Case Operadores.opMaior
                            Resp = EvalWhere.Eval(VetCriterios(I).Exp1) > EvalWhere.Eval(VetCriterios(I).Exp2)
                        Case Operadores.opMaiorIgual
                            Resp = EvalWhere.Eval(VetCriterios(I).Exp1) >= EvalWhere.Eval(VetCriterios(I).Exp2)
                        Case Operadores.opDiferente
                            Resp = EvalWhere.Eval(VetCriterios(I).Exp1) <> EvalWhere.Eval(VetCriterios(I).Exp2)
                        Case Operadores.opLike
                            Resp = EvalWhere.Eval(VetCriterios(I).Exp1) Like EvalWhere.Eval(VetCriterios(I).Exp2.Replace("%", "*"))
                    End Select
                End If
                ' Executa de acordo com o operador lógico (AND ou OR) anterior 
                If I > 0 Then
                    ' For I = 0 there is no earlier connector, so the first comparison starts the
                    ' chain unchanged.
                    Select Case VetCriterios(I - 1).BooleanOp
                        Case OpBooleanos.opAnd
                            Resp = RespAnterior And Resp
                        Case OpBooleanos.opOr
                            Resp = RespAnterior Or Resp
                    End Select
                End If
                RespAnterior = Resp
            End If
        Next
        Return RespAnterior
    End Function

    ''' <summary>
    ''' Closes every table object and ignores errors from each, so one failing table does not stop
    ''' the others.
    ''' </summary>
    Public Sub Close()
        If Tables IsNot Nothing Then
            For I As Integer = 0 To Tables.Count - 1
                Try
                    If Tables.Item(I) IsNot Nothing Then
                        With Tables.Item(I)
                            .Close()
                        End With
                    End If
                Catch
                End Try
            Next
        End If
    End Sub

    ''' <summary>
    ''' Disposes every table object, ignoring errors, then clears the field, table, grouping and
    ''' ordering lists.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If Tables IsNot Nothing Then
            For I As Integer = 0 To Tables.Count - 1
                Try
                    If Tables.Item(I) IsNot Nothing Then
                        With Tables.Item(I)
                            .Dispose()
                        End With
                    End If
                Catch
                End Try
            Next
            If ListFields IsNot Nothing Then ListFields.Clear()
            If ListTables IsNot Nothing Then ListTables.Clear()
            If GroupBy IsNot Nothing Then GroupBy.Clear()
            If OrderBy IsNot Nothing Then OrderBy.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Answers the Solver for each name it meets in an expression. "NAME(args)" runs a built-in
    ''' function, and a bare keyword gives a date or time value. Anything else is read as a field of
    ''' the current records, or returned as its own text when no listed table has it.
    ''' </summary>
    Private Sub EvalWhere_Variable(Variavel As String, ByRef Valor As Object) Handles EvalWhere.Variable
        ' Encontra uma variável (Custo * Quantidade) e retorna o valor
        Dim IP As Integer, NomeCampo As String, NomeFuncao As String
        '  Verificando se é uma função
        If Variavel.IndexOf("(") > 0 Then
            ' The arguments are the text between the first "(" and the first ")", split on commas
            ' where a function takes several.
            IP = Variavel.IndexOf("(")
            NomeCampo = Variavel.Substring(IP + 1, Variavel.IndexOf(")") - IP - 1)
            NomeFuncao = Variavel.Substring(0, IP)
            Select Case NomeFuncao
                Case "SUBSTRING" ' Substring(Campo,start,lenght)
                    Dim VetParametros As String() = NomeCampo.Split(",")
                    Dim RespostaTmp As String
                    RespostaTmp = CStr(EvalWhere.Eval(VetParametros(0)))
                    If RespostaTmp.TrimEnd <> "" Then
                        ' SUBSTRING's start is 1-based: SUBSTRING(NOME,2,3) on ABCDEF gives BCD. A
                        ' blank value leaves Valor untouched.
                        Valor = RespostaTmp.Substring(CInt(VetParametros(1)) - 1, CInt(VetParametros(2)))
                    End If
                Case "LCASE" ' LCASE(Campo)
                    Valor = CStr(EvalWhere.Eval(NomeCampo)).ToLower
                Case "UCASE" ' UCASE(Campo)
                    Valor = CStr(EvalWhere.Eval(NomeCampo)).ToUpper
                Case "ULCASE" ' ULCASE(Campo)
                    Valor = UString.ULCase(EvalWhere.Eval(NomeCampo))
                Case "LTRIM"
                    Valor = CStr(EvalWhere.Eval(NomeCampo)).TrimStart
                Case "RTRIM"
                    'delimita uma String a partir a partir da direita da expressão aplicada
                    Valor = CStr(EvalWhere.Eval(NomeCampo)).TrimEnd
                Case "TRIM"
                    Valor = CStr(EvalWhere.Eval(NomeCampo)).Trim
                Case "FORMAT"
                    ' Formata um valor numérico ou de data de acordo com a expressão formato ou possa ser formatado 
                    ' usando um dos formatos nomeados, como Moeda.
                    ' Formato() 
                    Dim VetParametros() As String = NomeCampo.Split(",")
                    ' FORMAT(value,'pattern') applies Visual Basic Format with the quotes removed
                    ' from the pattern, so FORMAT(PRECO,'0.00') shows PRECO with two decimals.
                    Valor = Format(EvalWhere.Eval(VetParametros(0)), VetParametros(1).Trim().Replace("'", ""))
                Case "LENGTH"
                    'retorna o tamanho do conteúdo de uma variável em tipo inteiro (INTEGER)
                    Valor = CStr(EvalWhere.Eval(NomeCampo)).Length
                Case "LEFT"
                    Dim VetParametros() As String = NomeCampo.Split(",")
                    ' LEFT(NOME,3) on ABCDEF gives ABC.
                    Valor = CStr(EvalWhere.Eval(VetParametros(0))).Substring(0, CInt(VetParametros(1)))
                Case "RIGHT"
                    Dim VetParametros() As String = NomeCampo.Split(",")
                    Dim TextoTmp As String = CStr(EvalWhere.Eval(VetParametros(0)))
                    ' RIGHT(NOME,2) on ABCDEF gives EF.
                    Valor = TextoTmp.Substring(TextoTmp.Length - CInt(VetParametros(1)))
                Case "TRUNCATE"
                    ' Fix drops the fraction toward zero, so 2.7 gives 2 and -2.7 gives -2.
                    Valor = CInt(Fix(CDbl(EvalWhere.Eval(NomeCampo))))
                    '  Funções de Data
                Case "DATAINVERTIDA"
                    ' These two functions receive the raw argument text, not its evaluated value.
                    Valor = UString.DataInvertida(NomeCampo)
                Case "DATANORMAL"
                    Valor = UString.DataNormal(NomeCampo)

            End Select
        Else
            '  Verificando se é uma constante
            Select Case Variavel
                Case "CURDATE"
                    '  Retorna a data corrente do sistema no formato "dd/mm/aaaa"
                    Valor = Today.ToShortDateString
                Case "CURTIME"
                    '  Retorna a hora corrente do sistema no formato "hh:mm:ss"
                    Valor = TimeString
                Case "DAYOFMONTH"
                    Valor = Date.Today.Day
                Case "DAYOFWEEK"
                    ' This is the DayOfWeek value: 0 for Sunday through 6 for Saturday.
                    Valor = Date.Today.DayOfWeek
                Case "HOUR"
                    Valor = Date.Now.Hour
                Case "MONTH"
                    Valor = Date.Today.Month
                Case "SECOND"
                    Valor = Date.Now.Second
                Case "YEAR"
                    Valor = Date.Today.Year
                Case Else
                    '  Verificando se é campo de alguma tabela
                    Dim VetNomeTabelaCampo() As String = Variavel.Split(".")
                    If VetNomeTabelaCampo.Length > 1 Then
                        ' "T.F" reads field F of table T by name.
                        Valor = Tables(VetNomeTabelaCampo(0)).FieldValue(VetNomeTabelaCampo(1))
                    Else
                        ' For an unqualified name, the first listed table that has the field
                        ' supplies its value.
                        For I As Integer = 0 To ListTables.Count - 1
                            If Tables(ListTables(I).ToString).IsField(Variavel) Then
                                Valor = Tables(ListTables(I).ToString).FieldValue(Variavel)
                                Exit Sub
                            End If
                        Next
                        '   Caso não seja campo, retorna a variavel como string
                        Valor = Variavel
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' One select-list item. FieldName is the field name or expression, or the function name when
    ''' Parameter holds its argument. Caption is the output title, and TableIndex and FieldIndex
    ''' locate the source field in Tables.
    ''' </summary>
    Friend Class SQLField
        Public FieldName As String
        Public TableName As String
        Public Caption As String
        Public FieldIndex As Integer
        Public TableIndex As Integer
        Public IsCalculated As Boolean
        Public FieldType As Type
        Public BtrieveFieldType As TBtrieveFieldType
        Public FieldSize As Integer
        Public Parameter As String
    End Class

    ''' <summary>
    ''' Ordered list of SQLField entries. The positions returned by Add are the column positions of
    ''' the result rows.
    ''' </summary>
    Friend Class SQLFieldCollection
        Private Fields As New ArrayList
        Public Sub Clear()
            Fields.Clear()
        End Sub
        Default Public Property Item(ByVal Key As Object) As SQLField
            Get
                ' A position of -1 or past the end gives Nothing instead of throwing. Key is
                ' compared as an Object.
                If Key <> -1 AndAlso Key < Fields.Count Then
                    Return Fields.Item(Key)
                Else
                    Return Nothing
                End If
            End Get
            Set(value As SQLField)
                Fields.Item(Key) = value
            End Set
        End Property

        Public ReadOnly Property Count() As Integer
            Get
                Return Fields.Count
            End Get
        End Property
        Public Function Add(ByVal FieldName As String) As Integer
            Dim Field As New SQLField()
            Field.FieldName = FieldName
            Fields.Add(Field)
            Return Fields.Count - 1
        End Function

        Public Function Add(ByVal Field As SQLField) As Integer
            Fields.Add(Field)
            Return Fields.Count - 1
        End Function

        Public Sub Add(ByVal FieldName As String, ByVal TableName As String, ByVal FieldIndex As Integer, ByVal TableIndex As Integer, ByVal IsCalculated As Boolean, ByVal FieldType As Type, ByVal Parameter As String)
            Dim Field As New SQLField
            Field.FieldName = FieldName
            Field.TableName = TableName
            Field.FieldIndex = FieldIndex
            Field.TableIndex = TableIndex
            Field.IsCalculated = IsCalculated
            Field.FieldType = FieldType
            Field.Parameter = Parameter
            Fields.Add(Field)
        End Sub

        ''' <summary>
        ''' Returns the first entry whose FieldName equals Name exactly, or -1.
        ''' </summary>
        Public Function Find(ByVal Name As String) As Integer
            For I As Integer = 0 To Fields.Count - 1
                If CType(Fields.Item(I), SQLField).FieldName = Name Then
                    Return I
                End If
            Next
            Return -1
        End Function
    End Class
End Class
