Option Explicit On

Imports System.Windows.Forms
Imports DoctorsOffice

''' <summary>
''' Reads and writes one table for objects that implement IClasseORM. Each operation leaves its
''' outcome in LastError and LastErrorDescription, and most raise Finish. Reads into a collection
''' rely on CreateNewObject to supply each object.
''' </summary>
Public Class ClasseDataAccess
    Implements IDisposable

    Public Enum DataRowState
        Added
        Deleted
        Detached
        Modified
        Unchanged
    End Enum

    Public Enum enumDataAccessOperation
        eDAOGetData
        eDAOUpdate
        eDAODelete
        eDAOInsert
    End Enum
    Public Enum enumDataBaseType
        eDataBaseTypePublicFolder
        eDataBaseTypePrivateFolder
        ' Names 003 passes: the private-folder ones go with DataBasePrivatePath, the rest with DataBasePath
        DBMSQLServer = eDataBaseTypePrivateFolder
        dbHistorico = eDataBaseTypePrivateFolder
        Btrieve = eDataBaseTypePublicFolder
        eBtrieve = eDataBaseTypePublicFolder
        eDataBaseBtrieve = eDataBaseTypePublicFolder
        BTRV = eDataBaseTypePublicFolder
        RDB = eDataBaseTypePublicFolder
        DBM4D = eDataBaseTypePublicFolder
        MgoDB = eDataBaseTypePublicFolder
        Doctors = eDataBaseTypePublicFolder
        eValorDefault = eDataBaseTypePublicFolder
        kDataBaseServidor = eDataBaseTypePublicFolder
        eDBBtrieveDRPATH = eDataBaseTypePublicFolder
    End Enum

    ''' <summary>
    ''' Negative codes belong to this class, and positive ones are table status codes passed
    ''' through.
    ''' </summary>
    Public Enum enumErrosDataAccess
        eErroDAOutrosErros = -1
        eErroDAEventoCreateObjectNaoDefinido = -2
    End Enum
    ''' <summary>
    ''' A handler must assign a new object to Obj. When none is supplied, reads into a collection
    ''' stop with eErroDAEventoCreateObjectNaoDefinido, or with an exception from GetNextRow.
    ''' </summary>
    Public Event CreateNewObject(ByRef Obj As Object)
    Public Event BeforeSave(ByVal Obj As Object, ByRef RowState As DataRowState, ByRef Cancel As Boolean)
    Public Event BeforeDelete(ByVal Obj As Object, ByRef Cancel As Boolean)
    Public Event BeforeRefreshControl(ByVal fieldName As String, ByVal Obj As Object, ByRef Value As Object, ByRef Cancel As Boolean)
    Public Event BeforeRefreshObject(ByVal fieldName As String, ByVal Obj As Object, ByRef Value As String, ByRef Cancel As Boolean)
    Public Event AfterSave(ByVal Obj As Object, ByVal Status As Integer)
    Public Event AfterDelete(ByVal Obj As Object, ByVal Status As Integer)
    Public Event AfterGetData(ByVal Obj As Object, ByVal Cancel As Boolean)
    Public Event Progress(ByVal NRowsReaded As Long, ByVal NRowsAffected As Long, ByRef Cancel As Boolean)
    Public Event Finish(ByVal Operation As enumDataAccessOperation, ByVal Async As Boolean, ByVal result As Object, ByVal NRowsAffected As Long, ByVal LastError As Integer, ByVal Canceled As Boolean)

    ''' <summary>
    ''' This shares the value -1 with eErroDAOutrosErros and with the -1 that GetNextRow sets for
    ''' invalid keys, filter errors and cancels. The value -1 alone does not tell them apart.
    ''' </summary>
    Public Const cErroTabelaInexistente As Integer = -1

    'Tabela atual a ser manipulada
    Public Table As PribeVio.BtrvTable
    Public Shared Property DataBasePath As String
    Public Shared Property DataBasePrivatePath As String

    Private Const Ok As Integer = 0

    Private Tabelas As New TabelasDoctors
    Private TableDef As PribeVio.BtrvTableDef

    ''' <summary>
    ''' The same position in each of these collections describes one binding.
    ''' </summary>
    Private BindList As New Collection
    Private BindListControls As New Collection
    Private BindListProperties As New Collection
    Private BindListDefaultValue As New Collection

    Private Campos() As String
    Private Valores() As Object

    Public LastError As Long
    Public LastErrorDescription As String
    Public TablePath As String
    Public IndexNumber As Integer
    ''' <summary>
    ''' When False, objects are neither copied into bound controls nor filled from them.
    ''' </summary>
    Public UpdateBinding As Boolean
    Public Interval As Long
    Public FetchingData As Boolean
    Public RowsReaded As Long
    Public RowsAffected As Long
    Public Cancel As Boolean
    Public AlwaysGetBtrievePosition As Boolean
    Private WithEvents TimerGet As Timer
    Private ResultadoGet As Object
    Public CollectionKeyField As String
    Private WithEvents EvalWhere As ZenleTro.ClasseAnalisaExpressao
    Private AplicaListDosCampos As Boolean
    Private ListDosCampos() As String
    Private KeyFilterAtual As String
    Private KeyNumberAtual As Integer
    Private FilterAtual As String
    Private ListOfFieldsAtual As String
    Private VetFieldsToFetch As Object
    Private GetAllRows As Boolean
    Private mvarFieldsToFetch As String
    ''' <summary>
    ''' 0 means the asynchronous read has no row limit.
    ''' </summary>
    Private AsyncMaxRows As Long

    ''' <summary>
    ''' The list is split as given, with no trimming, so "Codigo, Nome" yields "Codigo" and " Nome".
    ''' An empty value clears the list.
    ''' </summary>
    Public Property FieldsToFetch() As String
        Get
            FieldsToFetch = mvarFieldsToFetch
        End Get
        Set(ByVal Value As String)
            mvarFieldsToFetch = Value
            If Value = "" Then
                VetFieldsToFetch = Nothing
            Else
                VetFieldsToFetch = Split(mvarFieldsToFetch, ",")
            End If
        End Set
    End Property

    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal Tabela As TabelasDoctors.enumTabelasDoctors, ByVal DataBaseType As enumDataBaseType)
        MyBase.New()
        Init(Tabela, DataBaseType)
    End Sub
    ''' <summary>
    ''' DataBasePath or DataBasePrivatePath must be set before this runs. The file path is the
    ''' chosen folder, a backslash and the table's DefaultFileName. With an existing table, its
    ''' definition and file name are taken over and nothing is opened.
    ''' </summary>
    Public Function Init(ByVal Tabela As TabelasDoctors.enumTabelasDoctors, Optional ByVal DataBaseType As enumDataBaseType = enumDataBaseType.eDataBaseTypePublicFolder, Optional ByVal tbTabelaExistente As PribeVio.BtrvTable = Nothing) As Boolean

        'Abre a tabela no path standart

        If tbTabelaExistente Is Nothing Then
            TableDef = Tabelas.TableDefByTable(Tabela)

            If Not TableDef Is Nothing Then
                TablePath = CStr(IIf(DataBaseType = enumDataBaseType.eDataBaseTypePublicFolder, DataBasePath, DataBasePrivatePath) + "\" + TableDef.DefaultFileName)

                Table = New PribeVio.BtrvTable(TablePath, TableDef)

                If Not Table.IsOpen Then
                    LastError = Table.OpenTable()
                    LastErrorDescription = CStr(IIf((LastError = Ok), "", "Erro na abertura da tabela '" & TablePath & "'"))
                End If
            Else
                LastError = cErroTabelaInexistente
                LastErrorDescription = "Tabela inexistente"
            End If
        Else
            Table = tbTabelaExistente
            TableDef = tbTabelaExistente.TableDef
            TablePath = tbTabelaExistente.FileName
        End If

        UpdateBinding = True

        AlwaysGetBtrievePosition = False

        ' Intervalo de tempo entre um comando GetByFilter e outro. Deve ser de pelo menos 10ms
        Interval = 10

        VetFieldsToFetch = Nothing

        Init = (LastError = Ok)

    End Function

    Public Function NumberOfRecords() As Long
        NumberOfRecords = Table.NumberOfRecords
    End Function

    Public Sub GetObject(ByRef Obj As Object)
        RaiseEvent CreateNewObject(Obj)
    End Sub

    ''' <summary>
    ''' Key is a comma-separated list of field names. When no table key matches them, IndexNumber
    ''' and the table index stay as they were.
    ''' </summary>
    Public Function SetCurrentKey(ByVal Key As String) As Boolean
        Dim NumKey As Integer
        Dim KeyOk As Boolean
        Dim KeyFields As Object

        KeyFields = Split(Key, ",")

        NumKey = Table.KeyNumber(KeyFields)

        If NumKey <> -1 Then
            IndexNumber = NumKey
            KeyOk = True
        Else
            KeyOk = False
        End If

        'Seleciona o numero do Indice atual
        If KeyOk Then
            Table.IndexNumber = CShort(IndexNumber)
        End If

        SetCurrentKey = KeyOk
    End Function

    ''' <summary>
    ''' This overload only stores the number and does not change the table's current index.
    ''' </summary>
    Public Function SetCurrentKey(ByVal Key As Integer) As Boolean
        IndexNumber = Key
        SetCurrentKey = True
    End Function

    ''' <summary>
    ''' A RowState other than Unchanged is applied to the object or to every object in the
    ''' collection, while Unchanged lets each object's own RowState decide. Counters are reset here
    ''' but not in Update and Delete, where RowsAffected keeps adding up.
    ''' </summary>
    Public Function Execute(ByVal ObjOrCollection As Object, Optional ByVal RowState As DataRowState = DataRowState.Unchanged) As Boolean
        LastError = Ok
        RowsAffected = 0
        RowsReaded = 0

        If isCollection(ObjOrCollection) Then
            UpdateCollection(CType(ObjOrCollection, Collection), RowState)
        Else
            UpdateObject(CType(ObjOrCollection, IClasseORM), RowState)
        End If
        Execute = LastError = Ok
    End Function

    Public Function Insert(ByVal Obj As Object) As Boolean
        RowsAffected = 0
        RowsReaded = 0
        UpdateObject(CType(Obj, IClasseORM), DataRowState.Added)
        Insert = LastError = Ok
    End Function

    Public Function Update(ByVal Obj As Object) As Boolean
        UpdateObject(CType(Obj, IClasseORM), DataRowState.Modified)
        Update = LastError = Ok
    End Function

    Public Function Delete(ByVal Obj As Object) As Boolean
        UpdateObject(CType(Obj, IClasseORM), DataRowState.Deleted)
        Delete = LastError = Ok
    End Function

    Public Function GetFirst(ByVal Obj As Object) As Boolean
        If Table.MoveFirst() = Ok Then
            GetData(Obj)
        End If
        GetFirst = ObtemCodigoErroRetorno(Table.LastError)
    End Function

    Public Function GetLast(ByVal Obj As Object) As Boolean
        If Table.MoveLast = Ok Then GetData(Obj)
        GetLast = ObtemCodigoErroRetorno(Table.LastError)
    End Function

    Public Function GetNext(ByVal Obj As Object) As Boolean
        If Table.MoveNext() = Ok Then
            GetData(Obj)
        End If
        GetNext = ObtemCodigoErroRetorno(Table.LastError)
    End Function

    Public Function GetPrevious(ByVal Obj As Object) As Boolean
        If Table.MovePrevious() = Ok Then
            GetData(Obj)
        End If
        GetPrevious = ObtemCodigoErroRetorno(Table.LastError)
    End Function

    Public Function SeekRecordArray(ByVal Obj As Object, ByVal op As String, ByVal Values() As Object) As Boolean
        Dim GetCancel As Boolean
        Dim ResSeek As Integer

        RowsReaded = 0
        RowsAffected = 0
        ResSeek = Table.Seek(op, Values)
        If ResSeek = Ok Then
            GetData(Obj)
        End If
        SeekRecordArray = ObtemCodigoErroRetorno(Table.LastError)
        'obtenho o código de erro ".LastError" porque na
        'função ORM2Class este valor é zerado.

        RaiseEvent Finish(enumDataAccessOperation.eDAOGetData, False, Obj, IIf(ResSeek = Ok, 1, 0), ResSeek, GetCancel)
    End Function

    Public Function SeekRecord(ByVal Obj As Object, ByVal op As String, ByVal ParamArray Values() As Object) As Boolean
        Dim GetCancel As Boolean
        Dim ResSeek As Integer

        RowsReaded = 0
        RowsAffected = 0
        ResSeek = Table.Seek(op, Values)
        If ResSeek = Ok Then
            GetData(Obj)
        End If
        SeekRecord = ObtemCodigoErroRetorno(Table.LastError)
        'obtenho o código de erro ".LastError" porque na
        'função ORM2Class este valor é zerado.

        RaiseEvent Finish(enumDataAccessOperation.eDAOGetData, False, Obj, IIf(ResSeek = Ok, 1, 0), ResSeek, GetCancel)
    End Function

    Public Function GetById(ByVal result As Object, ByVal ID As Long) As Boolean
        Dim ObjResult As Object
        Dim GetCancel As Boolean
        Dim NRows As Long

        ObjResult = Nothing

        LastError = Ok
        LastErrorDescription = ""

        NRows = 0

        ' Clears any range left by an earlier KeyFilter query before seeking.
        Table.SetRangeOff()

        ' The unique key index is selected when the table has one; otherwise the seek uses
        ' whatever index is current.
        If Table.UniqueKeyIndex <> -1 Then
            Table.IndexNumber = CShort(Table.UniqueKeyIndex)
        End If

        If Table.SeekRecord("=", ID) = Ok Then
            ' For a collection only the record fields are exported. Bound controls, Position and
            ' RowState are not touched as they are in GetData.
            If isCollection(result) Then
                RaiseEvent CreateNewObject(ObjResult)
                If Not ObjResult Is Nothing Then
                    Table.ExportToObject(ObjResult)
                    InsereObjColecaoResposta(CType(result, Collection), ObjResult)
                    NRows = 1
                    RaiseEvent AfterGetData(ObjResult, GetCancel)
                End If
            Else
                GetData(result)
                NRows = 1
            End If
            GetById = True
        Else
            LastError = Table.LastError
            LastErrorDescription = "Valor não encontrado"
            GetById = False
        End If
        'obtenho o código de erro ".LastError" porque na
        'função ORM2Class este valor é zerado.

        RaiseEvent Finish(enumDataAccessOperation.eDAOGetData, False, result, NRows, CInt(LastError), GetCancel)
    End Function

    Private Function GetByFieldArray(ByVal result As Object, ByVal GreaterOrEqual As Boolean, ByVal FieldsArray() As String, ByVal ValuesArray() As Object, Optional ByVal KeyNumber As Integer = -1) As Boolean
        Dim ObjResult As Object
        Dim GetCancel As Boolean
        Dim TmpKeyNumber As Integer
        Dim NRows As Long
        Dim op As String
        Dim ResSeek As Integer

        ObjResult = Nothing

        GetByFieldArray = False

        LastError = Ok
        LastErrorDescription = ""

        Table.SetRangeOff()

        TmpKeyNumber = KeyNumber

        ' With no KeyNumber, the key is looked up from the field names themselves. The fields must
        ' form a key of the table or the search fails with "Chave inválida".
        If TmpKeyNumber = -1 Then
            'faz um seek na tabela de propriedades para identificar uma possível
            'chave natural existente.
            TmpKeyNumber = Table.KeyNumber(FieldsArray)
        End If

        If TmpKeyNumber <> -1 Then
            Table.IndexNumber = CShort(TmpKeyNumber)

            If GreaterOrEqual Then
                op = ">="
            Else
                op = "="
            End If

            ResSeek = Table.Seek(op, ValuesArray)

            If ResSeek = Ok Then
                'Se for uma coleção, é necessário popular a coleção
                'com todos os registros recuperados
                If isCollection(result) Then

                    GetCancel = False
                    FetchingData = True

                    ' After the seek, each row is checked against the search values, and the walk
                    ' ends at the first row that no longer matches. String values match as
                    ' prefixes.
                    While ResSeek = Ok And VerificaValoresOk(FieldsArray, ValuesArray) And Not GetCancel
                        RaiseEvent CreateNewObject(ObjResult)

                        If Not ObjResult Is Nothing Then
                            Table.ExportToObject(ObjResult, VetFieldsToFetch)
                            InsereObjColecaoResposta(CType(result, Collection), ObjResult)
                            NRows = NRows + 1
                            RaiseEvent AfterGetData(ObjResult, GetCancel)
                        Else
                            ' Rows already added stay in the collection. The search stops and
                            ' reports eErroDAEventoCreateObjectNaoDefinido.
                            GetByFieldArray = ObtemCodigoErroRetorno(enumErrosDataAccess.eErroDAEventoCreateObjectNaoDefinido, "Evento 'CreateNewObject' da classe DataAccess não foi definido. Não é possível preencher a coleção.")
                            RaiseEvent Finish(enumDataAccessOperation.eDAOGetData, False, result, 0, enumErrosDataAccess.eErroDAEventoCreateObjectNaoDefinido, GetCancel)
                            Exit Function
                        End If

                        If Not GetCancel Then
                            ResSeek = Table.MoveNext()
                        End If
                    End While

                    FetchingData = False

                    ' An error is reported only when no object was collected. Otherwise the
                    ' end-of-range status is replaced by 0.
                    RaiseEvent Finish(enumDataAccessOperation.eDAOGetData, False, result, NRows, IIf(NRows = 0, ResSeek, 0), GetCancel)
                Else
                    ObjResult = result
                    GetData(ObjResult)

                    RaiseEvent Finish(enumDataAccessOperation.eDAOGetData, False, result, 1, 0, GetCancel)
                End If
                GetByFieldArray = True
            Else
                'A chave pode ter sido encontrada, mas o resultado
                'tem que ter todos os registros iguais à chave
                'encontrada. É um range!!!

                'Se não encontrou uma chave, é um valor não encontrado basicamente
                'SÓ se a chave não foi encontrada.
                'Caso contrário, devido à ">=" utilizada, a chave pode não ter sido encontrada
                'mas registros estarão disponíveis.
                LastError = IIf(ChaveNaoEncontrada(Table.LastError), 0, Table.LastError)
                LastErrorDescription = "Valor não encontrado"
                GetByFieldArray = False

                RaiseEvent Finish(enumDataAccessOperation.eDAOGetData, False, result, 0, ResSeek, GetCancel)
            End If
        Else
            LastError = Table.LastError
            LastErrorDescription = "Chave inválida ou campo não é uma chave válida"
            GetByFieldArray = False

            RaiseEvent Finish(enumDataAccessOperation.eDAOGetData, False, result, 0, CInt(LastError), GetCancel)
        End If

    End Function

    Private Function GetByField(ByVal result As Object, ByVal GreaterOrEqual As Boolean, ByVal ParamArray ListOfFieldNamesAndValues() As Object) As Boolean
        ' The ParamArray alternates names and values. ("Codigo", 5, "Nome", "Sil") has upper bound
        ' 3, so 3 \ 2 = 1 and both arrays hold two entries. A trailing name without a value leaves
        ' its value Nothing.
        Dim FieldsArray(UBound(ListOfFieldNamesAndValues) \ 2) As String
        Dim ValuesArray(UBound(ListOfFieldNamesAndValues) \ 2) As Object
        Dim i, j As Integer

        'Separa o vetor de nomes de campos do vetor de valores
        i = 0
        For j = 0 To UBound(ListOfFieldNamesAndValues) Step 2
            FieldsArray(i) = CStr(ListOfFieldNamesAndValues(j))
            i = i + 1
        Next
        i = 0
        For j = 1 To UBound(ListOfFieldNamesAndValues) Step 2
            ValuesArray(i) = ListOfFieldNamesAndValues(j)
            i = i + 1
        Next
        Return GetByFieldArray(result, GreaterOrEqual, FieldsArray, ValuesArray)
    End Function

    Public Function GetByObject(ByVal Obj As Object, ByVal GreatOrEqual As Boolean, ByVal result As Object, Optional ByVal KeyNumber As Integer = -1) As Boolean
        Dim i As Integer
        Dim Members As Object
        ' The arrays are sized to the object's members and trimmed to the real count before the
        ' search.
        Dim ValuesArray(10) As Object
        Dim ValueAtual As Object
        Dim FieldsArray(10) As String
        Dim QtdMembers As Integer

        If Obj Is Nothing Or Not TypeOf Obj Is IClasseORM Then
            GetByObject = False
            LastErrorDescription = "Objeto inválido. Não implementa IClasseORM"
        Else
            QtdMembers = 0
            ' Only members that are non-empty strings or non-zero values take part, so a search
            ' for an empty string or for zero cannot be expressed here. At least one such member
            ' is needed.
            Members = Obj.ObtemMembros()
            ReDim FieldsArray(UBound(Members))
            ReDim ValuesArray(UBound(Members))
            For i = 0 To UBound(Members)
                ValueAtual = CallByName(Obj, Members(i), VbGet)

                If TypeName(ValueAtual) = "String" Then
                    If ValueAtual <> "" Then
                        FieldsArray(QtdMembers) = Members(i)
                        ValuesArray(QtdMembers) = ValueAtual
                        QtdMembers = QtdMembers + 1
                    End If
                Else
                    If ValueAtual <> 0 Then
                        FieldsArray(QtdMembers) = Members(i)
                        ValuesArray(QtdMembers) = ValueAtual
                        QtdMembers = QtdMembers + 1
                    End If
                End If
            Next
            If QtdMembers > 0 Then
                ReDim Preserve FieldsArray(QtdMembers - 1)
                ReDim Preserve ValuesArray(QtdMembers - 1)
                ' AjustaChave puts the fields in the order of the KeyNumber index before the seek.
                If QtdMembers > 0 Then AjustaChave(FieldsArray, ValuesArray, KeyNumber)
                GetByObject = GetByFieldArray(result, GreatOrEqual, FieldsArray, ValuesArray, KeyNumber)
            Else
                Return ObtemCodigoErroRetorno(enumErrosDataAccess.eErroDAOutrosErros, "Nenhuma campo do objeto preenchido para busca")
            End If
        End If
    End Function

    Public Function CloseTable() As Boolean
        If Not Table Is Nothing Then Table.Close()
        Return True
    End Function

    ''' <summary>
    ''' Call only while an asynchronous fetch is running. It stops TimerGet, which is Nothing before
    ''' AsyncGetByFilter starts it and after the fetch ends.
    ''' </summary>
    Public Sub AbortAsync()

        If ResultadoGet Is Nothing Then
            'Se for um single get. preencho o valor
            'do count e mando nil
            RaiseEvent Finish(enumDataAccessOperation.eDAOGetData, True, ResultadoGet, RowsAffected, 0, Cancel)
        Else
            'Se for a coleção, posso mandar o valor dela
            RaiseEvent Finish(enumDataAccessOperation.eDAOGetData, True, ResultadoGet, ResultadoGet.Count, 0, Cancel)
        End If

        TimerGet.Stop()
        TimerGet = Nothing
        ResultadoGet = Nothing
        FetchingData = False
    End Sub

    Public Function GetByFilter(Optional ByVal result As Object = Nothing, Optional ByVal NewQuery As Boolean = True, Optional ByVal MaxRows As Long = 0, Optional ByVal ListOfFields As String = "*", Optional ByVal KeyFilter As String = "", Optional ByVal Filter As String = "", Optional ByVal KeyNumber As Integer = -1) As Boolean
        Dim NRows As Long
        Dim ObjAtual As Object
        Dim NextOK As Boolean

        Cancel = False
        NRows = 0

        RowsAffected = 0

        ' With NewQuery False, RowsReaded keeps its value and the range stays. GetNextRow then
        ' continues after the last row of the previous call, using its filter and field list, and
        ' the query arguments given here are ignored.
        If NewQuery Then
            RowsReaded = 0
            Table.SetRangeOff()
        End If

        LastError = Ok
        LastErrorDescription = ""

        If isCollection(result) Then

            ObjAtual = Nothing

            FetchingData = True

            NextOK = GetNextRow(ObjAtual, ListOfFields, KeyFilter, Filter, KeyNumber)

            ' MaxRows 0 means no limit. The loop stops when rows run out, when Cancel is set by a
            ' Progress handler or on the public field, or at the limit. With MaxRows 3, no fourth
            ' row is read.
            While NextOK And Not Cancel And ((NRows < MaxRows) Or MaxRows = 0)
                InsereObjColecaoResposta(CType(result, Collection), ObjAtual)

                NRows = NRows + 1
                If (NRows < MaxRows) Or MaxRows = 0 Then
                    ObjAtual = Nothing
                    NextOK = GetNextRow(ObjAtual)
                Else
                    NextOK = False
                End If
            End While

            GetByFilter = (RowsAffected > 0)

            FetchingData = False

            ' The stored error is reported only when no row was returned.
            RaiseEvent Finish(enumDataAccessOperation.eDAOGetData, False, result, RowsAffected, IIf(RowsAffected = 0, LastError, Ok), Cancel)
        Else
            ObjAtual = result
            ' The object passed in receives the row, so CreateNewObject is not raised. GetData
            ' then exports the record again and refreshes the bound controls.
            If GetNextRow(ObjAtual, ListOfFields, KeyFilter, Filter, KeyNumber) Then
                GetData(ObjAtual)
                GetByFilter = True
            Else
                GetByFilter = False
            End If

            RaiseEvent Finish(enumDataAccessOperation.eDAOGetData, False, result, 1, CInt(LastError), Cancel)
        End If
    End Function

    ''' <summary>
    ''' KeyNumber defaults to 0 here, while GetByFilter and GetAll default to -1. With no KeyFilter,
    ''' an asynchronous read therefore switches the table to index 0 instead of keeping the current
    ''' one.
    ''' </summary>
    Public Function AsyncGetByFilter(Optional ByVal result As Object = Nothing, Optional ByVal MaxRows As Long = 0, Optional ByVal ListOfFields As String = "*", Optional ByVal KeyFilter As String = "", Optional ByVal Filter As String = "", Optional ByVal KeyNumber As Integer = 0) As Boolean
        Dim FirstRow As Object
        FirstRow = Nothing
        If isCollection(result) Then
            FetchingData = True
            Cancel = False
            AsyncMaxRows = MaxRows
            RowsAffected = 0
            RowsReaded = 0
            LastError = Ok
            LastErrorDescription = ""
            ResultadoGet = result
            ' The first row is read at once, and the timer then reads one more row per tick. A
            ' Windows Forms Timer ticks on the thread running the message loop, so rows arrive
            ' only while that loop runs. When there is no first row, no timer starts and no Finish
            ' event is raised.
            If GetNextRow(FirstRow, ListOfFields, KeyFilter, Filter, KeyNumber) Then
                InsereObjColecaoResposta(CType(result, Collection), FirstRow)
                TimerGet = New Timer
                TimerGet.Interval = CInt(Interval)
                TimerGet.Start()
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    Public Function GetAll(ByVal Resp As Object, Optional ByVal KeyNumber As Integer = -1) As Boolean
        GetAll = GetByFilter(Resp, True, 0, "*", "", "", KeyNumber)
    End Function

    ''' <summary>
    ''' The four collections are parallel and keyed by field name, so binding the same field twice
    ''' raises a duplicate-key error. An empty PropertyName binds Text.
    ''' </summary>
    Public Sub BindField(ByVal fieldName As String, ByVal ControlName As Control, Optional ByVal PropertyName As String = "", Optional ByVal DefaultValue As Object = Nothing)
        If PropertyName = "" Then PropertyName = "Text"
        BindList.Add(fieldName, fieldName)
        BindListProperties.Add(PropertyName, fieldName)
        BindListControls.Add(ControlName, fieldName)
        BindListDefaultValue.Add(DefaultValue, fieldName)
    End Sub

    ''' <summary>
    ''' Cancel is not reset between fields, so once a handler cancels one field every later field is
    ''' skipped too. Non-string values are written as their CStr text.
    ''' </summary>
    Public Sub BindingRefreshControls(ByVal Obj As Object)
        Dim index As Integer 'Índice dentro da coleção do binding
        Dim Valor As Object 'Valor sendo tratado
        Dim Cancel As Boolean

        If UpdateBinding And BindList.Count > 0 Then
            For index = 1 To BindList.Count
                'Recupera o valor do objeto através do nome
                'do campo associado
                Valor = CallByName(Obj, CStr(BindList.Item(index)), VbGet)

                RaiseEvent BeforeRefreshControl(CStr(BindList.Item(index)), Obj, Valor, Cancel)

                If Not Cancel Then
                    If VarType(Valor) = VariantType.String Then
                        CallByName(BindListControls.Item(index), CStr(BindListProperties.Item(index)), VbLet, Valor)
                    Else
                        CallByName(BindListControls.Item(index), CStr(BindListProperties.Item(index)), VbLet, CStr(Valor))
                    End If
                End If
            Next index
        End If
    End Sub

    ''' <summary>
    ''' The object's current value decides the conversion. A string member takes the text and any
    ''' other member gets Val of it, so "12abc" becomes 12 and "" becomes 0. Cancel carries over
    ''' between fields here as well.
    ''' </summary>
    Public Sub BindingRefreshObject(ByVal Obj As Object)
        Dim index As Integer 'Índice dentro da coleção do binding
        Dim Valor As String 'Valor sendo tratado
        Dim oldValue As Object 'Valor atual do objeto
        Dim Cancel As Boolean

        If UpdateBinding And BindList.Count > 0 Then
            For index = 1 To BindList.Count
                'Recupera o valor do controle através da propriedade
                'associada
                Valor = CStr(CallByName(BindListControls.Item(index), CStr(BindListProperties.Item(index)), VbGet))

                oldValue = CallByName(Obj, CStr(BindList.Item(index)), VbGet)

                RaiseEvent BeforeRefreshObject(CStr(BindList.Item(index)), Obj, Valor, Cancel)

                If Not Cancel Then
                    'se o campo do objeto for string coloca o texto, senão o valor numérico
                    If VarType(oldValue) = VariantType.String Then
                        CallByName(Obj, CStr(BindList.Item(index)), VbLet, Valor)
                    Else
                        CallByName(Obj, CStr(BindList.Item(index)), VbLet, Val(Valor))
                    End If
                End If
            Next index
        End If
    End Sub

    Public Sub BindingClearControls(Optional ByVal Obj As Object = Nothing)
        Dim index As Integer 'Índice dentro da coleção do binding

        If BindList.Count > 0 Then
            For index = 1 To BindList.Count
                ' Comparing with Nothing uses the type's default value, so a default of 0 or ""
                ' counts as no default. In that case only Text properties are cleared and the
                ' object is left as it is. This runs even when UpdateBinding is False.
                If BindListDefaultValue.Item(index) <> Nothing Then
                    CallByName(BindListControls.Item(index), CStr(BindListProperties.Item(index)), VbLet, CStr(BindListDefaultValue.Item(index)))
                    If Not Obj Is Nothing Then
                        CallByName(Obj, CStr(BindList.Item(index)), VbLet, BindListDefaultValue.Item(index))
                    End If
                Else
                    If UCase(BindListProperties.Item(index)) = "TEXT" Then
                        CallByName(BindListControls.Item(index), CStr(BindListProperties.Item(index)), VbLet, "")
                    End If
                End If
            Next index
        End If
    End Sub

    ''' <summary>
    ''' Members are reset to "" or 0 and the object is marked Added, so the next Execute inserts it
    ''' as a new record. Only members that differ from the empty value are written.
    ''' </summary>
    Public Sub ClearObject(ByVal Obj As Object)
        Dim i As Integer
        Dim Members As Object
        Dim ValueAtual As Object

        If Not TypeOf Obj Is IClasseORM Then Exit Sub
        Members = Obj.ObtemMembros()
        For i = 0 To UBound(Members)
            ValueAtual = CallByName(Obj, Members(i), VbGet)
            If TypeName(ValueAtual) = "String" Then
                If ValueAtual <> "" Then
                    CallByName(Obj, CStr(Members(i)), VbLet, "")
                End If
            Else
                If ValueAtual <> 0 Then
                    CallByName(Obj, CStr(Members(i)), VbLet, 0)
                End If
            End If
        Next
        Obj.RowState = DataRowState.Added
        Obj.LastError = Ok
    End Sub

    ''' <summary>
    ''' The record is copied into the object before controls are refreshed and AfterGetData is
    ''' raised, so both see the loaded values. RowState becomes Unchanged, so a later Execute writes
    ''' nothing until the state changes.
    ''' </summary>
    Private Sub GetData(ByVal Obj As Object)
        ConverterORM(Obj)
        BindingRefreshControls(Obj)
        Dim Cancel As Boolean

        RaiseEvent AfterGetData(Obj, Cancel)
    End Sub

    Private Sub UpdateCollection(ByVal Colecao As Collection, Optional ByVal RowState As DataRowState = DataRowState.Unchanged)
        Dim Obj As Object

        ' Controls are not read into each object of the collection. UpdateBinding is set back to
        ' True afterwards even if it was False before.
        UpdateBinding = False

        For Each Obj In Colecao
            If Not Obj Is Nothing Then
                UpdateObject(CType(Obj, IClasseORM), RowState)
            End If
        Next Obj

        UpdateBinding = True
    End Sub

    Private Sub UpdateObject(ByVal ClasseORM As IClasseORM, Optional ByVal RowState As DataRowState = DataRowState.Unchanged)
        ' Any exception raised in this routine, including one from a BeforeSave, BeforeDelete,
        ' AfterSave or Finish handler, ends the operation with eErroDAOutrosErros in LastError.
        On Error GoTo ErroUpdateObject
        Dim Cancel As Boolean
        Dim ObjResult As Object
        Dim KeyIndex As Integer
        Dim NaoLocalizado As Boolean

        Cancel = False

        If RowState <> DataRowState.Unchanged Then
            ClasseORM.RowState = RowState
        End If

        Select Case ClasseORM.RowState
            Case DataRowState.Added
                ' Bound control values are copied into the object first, so BeforeSave handlers
                ' and the written record both see what is on the form. UpdateCollection turns this
                ' off.
                BindingRefreshObject(ClasseORM)

                ' A handler may change RowState through the ByRef argument, but the branch already
                ' chosen still runs.
                RaiseEvent BeforeSave(ClasseORM, ClasseORM.RowState, Cancel)

                If Not Cancel Then
                    'Move os dados do objeto para a tabela

                    Table.Clear()

                    Table.ImportFromObject(ClasseORM)

                    If Table.Insert() Then
                        ' Position is stored only after a successful insert, and only when the
                        ' table has no unique field or AlwaysGetBtrievePosition is set. Without a
                        ' unique field, Delete and Update find the record by this Position.
                        If Table.UniqueFieldIndex = -1 Or AlwaysGetBtrievePosition Then
                            ClasseORM.Position = Table.Position
                        End If

                    End If

                    RaiseEvent AfterSave(ClasseORM, Table.LastError)
                End If
                ' Finish is raised with one row even when BeforeSave cancels.
                RaiseEvent Finish(enumDataAccessOperation.eDAOInsert, False, ClasseORM, 1, CInt(Table.LastError), Cancel)

            Case DataRowState.Deleted
                RaiseEvent BeforeDelete(ClasseORM, Cancel)
                If Not Cancel Then

                    Dim Atualizou As Boolean

                    Atualizou = False

                    If Table.UniqueFieldIndex <> -1 Then
                        RowsReaded = RowsReaded + 1
                        ' The key value is read from the object, so the record is found by the
                        ' object's unique field wherever the table was left.
                        ObjResult = CallByName(ClasseORM, Table.UniqueFieldName, VbGet)
                        KeyIndex = Table.UniqueKeyIndex
                        If KeyIndex <> -1 Then
                            'seta a chave da tabela, para poder excluir,
                            'e adiciona desta forma o último registro lido
                            Table.IndexNumber = CShort(KeyIndex)
                        End If
                        Atualizou = Table.SeekRecord("=", ObjResult) = Ok
                    Else
                        ' A Position of 0 means the record was never located. Nothing is deleted,
                        ' and LastError reports eErroDAOutrosErros.
                        If ClasseORM.Position <> 0 Then
                            RowsReaded = RowsReaded + 1
                            Table.Position = ClasseORM.Position
                            Atualizou = Table.LastError = Ok
                        Else
                            NaoLocalizado = True
                        End If
                    End If
                    If Atualizou Then
                        'Exclui o registro.
                        Table.Delete()
                    End If

                End If
                RaiseEvent Finish(enumDataAccessOperation.eDAODelete, False, ClasseORM, 1, Table.LastError, Cancel)

            Case DataRowState.Modified
                BindingRefreshObject(ClasseORM)

                RaiseEvent BeforeSave(ClasseORM, ClasseORM.RowState, Cancel)

                If Not Cancel Then
                    Dim Atualizou As Boolean

                    Atualizou = False

                    If Table.UniqueFieldIndex <> -1 Then
                        ' As in Delete, the key value is read from the object itself, so an
                        ' update finds the record by the object's unique field wherever the table
                        ' was left.
                        ObjResult = CallByName(ClasseORM, Table.UniqueFieldName, VbGet)

                        KeyIndex = Table.UniqueKeyIndex
                        If KeyIndex <> -1 Then
                            'seta a chave da tabela, para poder atualizar
                            'corretamente, e adiciona desta forma o último
                            'registro lido
                            Table.IndexNumber = CShort(KeyIndex)
                        End If
                        Atualizou = (Table.SeekRecord("=", ObjResult) = Ok)
                    Else
                        If ClasseORM.Position <> 0 Then
                            Table.Position = ClasseORM.Position
                            Atualizou = Table.LastError = Ok
                        End If
                    End If

                    If Atualizou Then
                        RowsReaded = RowsReaded + 1
                        'Move os dados do objeto para a tabela
                        Table.ImportFromObject(ClasseORM)

                        Table.Update()
                        RaiseEvent AfterSave(ClasseORM, Table.LastError)
                    End If

                End If
                RaiseEvent Finish(enumDataAccessOperation.eDAOUpdate, False, ClasseORM, 1, Table.LastError, Cancel)

        End Select

        'status do último erro
        LastError = Table.LastError
        If NaoLocalizado Then
            LastError = enumErrosDataAccess.eErroDAOutrosErros
            LastErrorDescription = "Registro não localizado"
        End If

        'Status da ação
        ClasseORM.LastError = CInt(LastError)

        ' Only a zero status counts the object as affected and resets it to Unchanged. A failed
        ' object keeps its RowState, so a later Execute processes it again the same way.
        If LastError = Ok Then
            RowsAffected = RowsAffected + 1

            'Muda o estado do objeto para UNCHANGED
            'para que possa ser reeditado,
            ClasseORM.RowState = DataRowState.Unchanged
        End If
        Exit Sub

ErroUpdateObject:
        LastError = enumErrosDataAccess.eErroDAOutrosErros
        LastErrorDescription = Err.Description
        ClasseORM.LastError = CInt(LastError)
    End Sub

    Private Sub Class_Terminate()
        Table.CloseTable()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Table.CloseTable()
    End Sub

    Private Sub ConverterORM(ByVal ClasseORM As Object)
        Table.ExportToObject(ClasseORM)

        If Table.UniqueFieldIndex = -1 Or AlwaysGetBtrievePosition Then
            On Error Resume Next
            ClasseORM.Position = Table.Position
        End If

        ClasseORM.RowState = DataRowState.Unchanged  'O estado do objeto passa a ser o padrão
    End Sub

    ''' <summary>
    ''' An identifier that names a table field takes that field's value from the current record
    ''' buffer, so the filter is evaluated against the row GetNextRow has just reached. Other
    ''' identifiers keep the value given.
    ''' </summary>
    Private Sub EvalWhere_Identificador(ByVal NomeIdentificador As String, ByRef Valor As Object, ByVal TipoIdentificador As ZenleTro.ClasseAnalisaExpressao.enumTipoToken) Handles EvalWhere.Identificador
        Dim Campo As PribeVio.BtrieveField

        TipoIdentificador = ZenleTro.ClasseAnalisaExpressao.enumTipoToken.eStringTok

        If Not Table Is Nothing Then
            If Table.IsField(NomeIdentificador) Then
                Valor = Table.FieldValue(NomeIdentificador)

                Campo = Table.TableDef.GetField(NomeIdentificador)
                If Campo.BtrieveType = PribeVio.TBtrieveFieldType.tbBinary Then
                    TipoIdentificador = ZenleTro.ClasseAnalisaExpressao.enumTipoToken.eNumericoTok
                Else
                    TipoIdentificador = ZenleTro.ClasseAnalisaExpressao.enumTipoToken.eOperadorTok
                End If
            End If
        End If
    End Sub

    Private Sub TimerGet_ThatTime() Handles TimerGet.Tick
        Dim Obj As Object

        Obj = Nothing

        ' The first row read in AsyncGetByFilter is already counted in RowsAffected. Example: with
        ' MaxRows 1 the first tick ends the fetch with one row, and with 0 there is no limit.
        If (RowsAffected >= AsyncMaxRows) And (AsyncMaxRows > 0) Then
            'Lida pela ResultadoGet
        Else
            If GetNextRow(Obj) Then
                If Not ResultadoGet Is Nothing Then
                    InsereObjColecaoResposta(CType(ResultadoGet, Collection), Obj)
                End If
            Else
                'Não tem próximo. Sai fora
                GoTo ByeTimerGet
            End If
            Exit Sub
        End If

ByeTimerGet:
        If ResultadoGet Is Nothing Then
            ' A Nothing result keeps no rows, so the count reported is RowsAffected instead of a
            ' collection size.
            RaiseEvent Finish(enumDataAccessOperation.eDAOGetData, True, ResultadoGet, RowsAffected, CInt(LastError), Cancel)
        Else
            RaiseEvent Finish(enumDataAccessOperation.eDAOGetData, True, ResultadoGet, ResultadoGet.Count, CInt(LastError), Cancel)
        End If
        TimerGet.Stop()
        TimerGet = Nothing
        ResultadoGet = Nothing
        FetchingData = False
    End Sub

    ''' <summary>
    ''' Nothing counts as a collection. A read with no result object still walks the rows and raises
    ''' CreateNewObject for each, but keeps the objects nowhere.
    ''' </summary>
    Public Function isCollection(ByVal Var As Object) As Boolean
        isCollection = False
        If Var Is Nothing Then
            isCollection = True
        ElseIf TypeOf (Var) Is ICollection Or TypeOf (Var) Is Collection Then
            isCollection = True
        Else
            isCollection = False
        End If
    End Function

    'Ajusta a chave envolvida em uma pesquisa baseada em objeto. Remove campos entre os campos que formam a chave
    'para que nunca possa ser utilizado um campo, caso exista uma sequência de campos que compõe a chave primária
    Private Sub AjustaChave(ByVal FIELDS() As String, ByVal Values() As Object, ByVal KeyNumber As Integer)
        ' The arrays passed in are reordered in place, because ByVal copies only the array
        ' reference and the caller sees the new order. Fields are put in the order of the index
        ' whose KeyNumber matches, and a field outside that index is left as Nothing. Example:
        ' fields (Codigo, Nome, Data) with index fields (Data, Codigo) become (Data, Codigo,
        ' Nothing). If no index matches, or no field is found in it, the arrays stay as they were.
        Dim TmpFields(UBound(FIELDS)) As String
        Dim TmpValues(UBound(Values)) As Object
        Dim achou As Boolean
        Dim Pos As Integer

        achou = False
        Pos = 0

        For i As Integer = 1 To TableDef.Indexes.Count
            If TableDef.Indexes.Item(i).KeyNumber = KeyNumber Then
                'Se valor na posição j do indice = fields(k) coloca em tmpfields(k),
                'tmpvalues(k) = Values(k), achou = True

                For j As Integer = 1 To TableDef.Indexes.Item(i).FIELDS.Count
                    For k As Integer = 0 To UBound(FIELDS)
                        If UCase(FIELDS(k)) = UCase(TableDef.Indexes.Item(i).FIELDS(j)) Then
                            TmpFields(Pos) = FIELDS(k)
                            TmpValues(Pos) = Values(k)
                            Pos = Pos + 1
                            achou = True
                            Exit For
                        End If
                    Next k
                Next j
                Exit For
            End If
        Next i

        If achou Then
            'Se achou faz o processo reverso
            For i As Integer = 0 To UBound(FIELDS)
                FIELDS(i) = TmpFields(i)
                Values(i) = TmpValues(i)
            Next i
        End If

    End Sub

    'Verifica se os valores obtidos da tabela combinam com os valores especificados na pesquisa
    'nos casos em que é dado um identificador de busca exato (GetByObject, GetByFilter).
    Private Function VerificaValoresOk(ByVal FieldsArray() As String, ByVal ValuesArray() As Object) As Boolean
        Dim n As Integer

        For n = 0 To UBound(FieldsArray)
            If VarType(ValuesArray(n)) = VariantType.String Then
                ' Like with a trailing "*" makes this a prefix test, so a search value "Sil"
                ' accepts "Silva". Characters such as ?, # and [ in the value act as Like
                ' patterns.
                If Not Table.FieldValue(FieldsArray(n)) Like ValuesArray(n) + "*" Then Return False
                'Não utilizo a expressão 'Val(..)' aqui pois ela não foi utilizada para recuperar
                'os dados na primeira etapa.
            ElseIf Table.FieldValue(FieldsArray(n)) <> ValuesArray(n) Then
                Return False
            End If
        Next

        Return True
    End Function

    'Analiza todos os campos utilizados na expressão do filtro, como FieldsFilter = "Codigo,numero>7",
    'e com o JIM diferente de 0, e verifica se todos os campos utilizados são campos chave
    'Caso esta função retorne 'True', ao abrir o Cursor para ele deve ser utilizada a função 'setrange',
    'caso contrário, existe a grande possibilidade de leituras 'fantasmas'. Nestes casos, é preferível
    'deixar de utilizar o  SetKey para nunca ter a possibilidade do SetKey ser correto (Só com este campos)
    'e vir com campos vazios no processamento, ocorrendo assim situações inconsistentes do processo.
    'Retorna também o número da Chave que é criada com os campos da expressão. É o chamado Jim-key. É retornado
    'um valor diferente de 0 somente se os campos são exatamente uma Key existente na tabela.
    Private Function ObtemChaveTabela(ByVal KeyFilter As String, ByRef KeyNumber As Integer) As Boolean
        Dim Valores As Integer
        Dim Token As String
        Dim Campos() As String
        Dim Campo As PribeVio.BtrieveField
        Dim NumKey As Integer
        Dim RS As Boolean
        Dim Hash As New Hashtable
        Dim ER As String
        Dim i As Integer
        Dim ObjResult As Object
        Dim CampoAtual As String

        Campos = Nothing

        Table.SetRangeOff()

        If KeyFilter <> "" Then

            'Verifica uma a uma as expressões <campo> <operador relacional> <valor>
            'e checa se existe uma key na tabela com exatamente a mesma estrutura
            '...e retorna o índice mais apropriado.

            'Obtém o próximo token. Este token  um campo.
            ReDim Campos(10)
            i = 1
            Do
                Token = ZenleTro.ClasseAnalisaExpressao.GetNextToken(i, KeyFilter, True, ZenleTro.ClasseAnalisaExpressao.enumTipoToken.eStringTok, ZenleTro.ClasseAnalisaExpressao.enumTipoToken.eStringTok)
                If Token <> "" Then

                    If Table.IsField(Token) Then
                        'Se existir o campo, armazena no vetor com todos os campos utilizados
                        'no KeyFilter que indica o range
                        If Not Hash.ContainsKey(UCase(Token)) Then
                            ' Campos has eleven slots, so a KeyFilter can name at most eleven
                            ' distinct fields.
                            Campos(Valores) = Token
                            Hash.Add(UCase(Token), Token)
                            Valores = Valores + 1
                        End If
                        ER = ZenleTro.ClasseAnalisaExpressao.GetNextToken(i, KeyFilter, True, ZenleTro.ClasseAnalisaExpressao.enumTipoToken.eStringTok, ZenleTro.ClasseAnalisaExpressao.enumTipoToken.eStringTok)
                        CampoAtual = ZenleTro.ClasseAnalisaExpressao.GetNextToken(i, KeyFilter, True, ZenleTro.ClasseAnalisaExpressao.enumTipoToken.eStringTok, ZenleTro.ClasseAnalisaExpressao.enumTipoToken.eStringTok)
                        'Define o valor correto de acordo com o tipo do campo. Como
                        'está txt sempre, conversão automática não é feita. Se devolver
                        'o texto, não encontra...
                        Campo = Table.TableDef.GetField(Token)
                        ' Date and binary fields keep the text as written, and every other type
                        ' goes through Val. Val reads a leading number with a period as decimal
                        ' separator and stops at the first character it cannot use, so "12.5"
                        ' gives 12.5 and "abc" gives 0.
                        If Campo.BtrieveType = PribeVio.TBtrieveFieldType.tbDate Or
                           Campo.BtrieveType = PribeVio.TBtrieveFieldType.tbBinary Then
                            ObjResult = CampoAtual
                        Else
                            'O valor do NumericBinário(Decimal) e de Float deve ser convertido
                            ObjResult = Val(CampoAtual)
                        End If

                        'Se existir o slogan "Range - Daqui pra cima" do campo, muda o
                        'valor mínimo deste campo
                        RS = CBool(IIf(ER = "=" Or ER = ">=" Or ER = "<=", True, False))
                        If ER = "=" Or ER = ">=" Or ER = ">" Then Table.SetMinRange(Token, ObjResult, RS)

                        'Se existir o slogan "Range - Daqui pra baixo" do campo, muda o
                        'valor máximo deste campo
                        If ER = "=" Or ER = "<=" Or ER = "<" Then Table.SetMaxRange(Token, ObjResult, RS)
                    Else
                        ObtemChaveTabela = False
                        LastErrorDescription = "Expressão '" & KeyFilter & "' inválida. Campo '" & Token & "' não é um campo válido da tabela"
                        Exit Function
                    End If
                    Token = ZenleTro.ClasseAnalisaExpressao.GetNextToken(i, KeyFilter, True, ZenleTro.ClasseAnalisaExpressao.enumTipoToken.eStringTok, ZenleTro.ClasseAnalisaExpressao.enumTipoToken.eStringTok)
                Else
                    Exit Do
                End If
            Loop While Token <> ""
        End If
        'Obtenho o numero da key da tabela e a posiciono nesta chave
        'para garantir integridade no processo, realizado abaixo.

        If Valores > 0 Then
            NumKey = Table.KeyNumber(Campos)
            'Se o key number for -1, o recordset é configurado para .setkey. Caso
            'contrário está errado. Campos preenchidos não correspondem a uma das
            'keys criados no desenho do banco de dados!
            If NumKey = -1 Then
                NumKey = KeyNumber
                ' When the fields match no key, the range is cleared and the query is refused.
                ' GetNextRow then reports error -1.
                Table.SetRangeOff()
                ObtemChaveTabela = False
                LastErrorDescription = "Expressão '" & KeyFilter & "' inválida. Nenhuma chave da tabela encontrada que corresponda aos campos informados"
                Exit Function
            End If
        Else
            NumKey = KeyNumber
        End If
        ' With no KeyFilter, the KeyNumber passed in is used as is, and -1 leaves the table on its
        ' current index. The chosen number goes back to the caller through the ByRef argument.
        If NumKey <> -1 Then
            Table.IndexNumber = CShort(NumKey)
            KeyNumber = NumKey
        End If

        ObtemChaveTabela = True
    End Function

    'O objeto DataAccess realiza uma verificação para determinar se um campo do registro recuperado é ou não é
    'um dos campos especificadsa para ser lido. Caso o campo não tenha sido especificado como um campo a ser lido
    'o mesmo é ignorado na atribuição de valor aos objetos de negócio (Conversão de registro de tabela para objetos)

    Private Function GetNextRow(ByRef Obj As Object, Optional ByVal pListOfFields As String = "*", Optional ByVal pKeyFilter As String = "", Optional ByVal pFilter As String = "", Optional ByVal pKeyNumber As Integer = 0) As Boolean
        Dim RowOk As Boolean
        Dim TipoToken As ZenleTro.ClasseAnalisaExpressao.enumTipoToken
        Dim Res As Integer

        Cancel = False

        ' The first call after RowsReaded is reset to 0 sets up the query. It saves the field
        ' list, KeyFilter, Filter and key number, sets the range and moves to the first row. Every
        ' later call ignores its arguments and only moves to the next row, so a new query needs
        ' RowsReaded set back to 0 first.
        If RowsReaded = 0 Then
            'Altera o conteúdo das variáveis, pois não é possível
            'colocar valores default em ParamArray
            ListOfFieldsAtual = pListOfFields
            KeyFilterAtual = pKeyFilter
            FilterAtual = pFilter
            KeyNumberAtual = pKeyNumber
            If ObtemChaveTabela(KeyFilterAtual, KeyNumberAtual) Then
                If FilterAtual <> "" Then
                    If EvalWhere Is Nothing Then
                        EvalWhere = New ZenleTro.ClasseAnalisaExpressao
                    End If
                End If
                ' An empty list or "*" defers to FieldsToFetch, and any other list replaces it for
                ' this query.
                If ListOfFieldsAtual = "" Or ListOfFieldsAtual = "*" Then
                    AplicaListDosCampos = False
                Else
                    ListDosCampos = Split(ListOfFieldsAtual, ",")
                    AplicaListDosCampos = True
                End If
                Res = Table.MoveFirst()
                If Res <> Ok Then LastErrorDescription = "Tabela vazia ou valor das chaves não encontrado"
            Else
                LastError = -1
                LastErrorDescription = "Chave inválida ou campos não vazem parte de uma chave válida"
                FetchingData = False
                Return False
            End If
        Else
            Res = Table.MoveNext()
        End If

        RowsReaded = RowsReaded + 1

        If Res = Ok Then
            RowOk = True
            If FilterAtual <> "" Then
                'Executa a função
                Do
                    ' Identifiers in the expression are resolved by EvalWhere_Identificador
                    ' against the current record buffer. Rows for which it is False are skipped
                    ' with MoveNext until one passes or the table ends. Each skipped row counts in
                    ' RowsReaded but not in RowsAffected.
                    RowOk = CBool(EvalWhere.CalculaValorExpressao(FilterAtual, TipoToken))
                    If TipoToken = ZenleTro.ClasseAnalisaExpressao.enumTipoToken.eErroTok Then
                        'erro na string de condição
                        LastError = -1
                        LastErrorDescription = EvalWhere.MensagemErro
                        FetchingData = False
                        Return False
                    End If
                    If Not RowOk Then
                        Res = Table.MoveNext()
                        RowsReaded = RowsReaded + 1
                    End If
                Loop Until RowOk Or Res <> Ok
            End If

            If RowOk Then
                RowsAffected = RowsAffected + 1

                If Obj Is Nothing Then
                    'se não recebe um objeto, é porque o get não era de collection e não
                    'recebeu a criação externa
                    RaiseEvent CreateNewObject(Obj)
                End If

                If Not Obj Is Nothing Then
                    If AplicaListDosCampos Then
                        Table.ExportToObject(Obj, ListDosCampos)
                    Else
                        Table.ExportToObject(Obj, VetFieldsToFetch)
                    End If

                    'Muda o estado #Changed para default para evitar postar
                    'dados errados.
                    Obj.RowState = DataRowState.Unchanged

                    If Table.UniqueFieldIndex = -1 Or AlwaysGetBtrievePosition Then
                        ' Once this runs, On Error Resume Next stays in effect for the rest of
                        ' this call. An exception thrown afterwards by an AfterGetData or Progress
                        ' handler is skipped instead of reaching the caller. It also lets objects
                        ' without a Position member load.
                        On Error Resume Next
                        Obj.Position = Table.Position
                    End If

                    'Returns the current record
                    RaiseEvent AfterGetData(Obj, Cancel)
                Else
                    GetNextRow = ObtemCodigoErroRetorno(enumErrosDataAccess.eErroDAEventoCreateObjectNaoDefinido, "Evento 'CreateNewObject' da classe DataAccess não foi definido. Não é possível preencher a coleção.")
                    ' LastError and its description are set before the exception, so they can
                    ' still be read after it is caught.
                    Throw New Exception("Evento 'CreateNewObject' da classe DataAccess não foi definido. Não é possível preencher a coleção.")
                    Exit Function
                End If
                GetNextRow = True
            Else
                FetchingData = False
                GetNextRow = False
            End If
            ' Raised once per call after a row is accepted or the filter runs out of rows. A
            ' handler can set Cancel to end the read.
            RaiseEvent Progress(RowsReaded, RowsAffected, Cancel)
        Else
            'No more records.
            FetchingData = False
            LastError = Table.LastError
            GetNextRow = False
        End If

        ' Cancel set during this call, by a Progress handler or on the public field, turns even an
        ' accepted row into a failed read with error -1.
        If Cancel Then
            GetNextRow = False
            LastError = -1
            LastErrorDescription = "Operação cancelado"
        End If
    End Function

    'Se passar o código zero, zera o LastError e a mensagem.
    'Códigos negativos usam a mensagem informada; os demais usam a mensagem informada ou a mensagem padrão do código.
    'Retorna True somente se o LastError resultante for zero.
    Private Function ObtemCodigoErroRetorno(ByVal CodigoErro As Integer, Optional ByVal Msg As String = "") As Boolean
        If CodigoErro = Ok Then
            LastError = Ok
            LastErrorDescription = ""
        ElseIf CodigoErro < 0 Then
            LastError = CodigoErro
            LastErrorDescription = Msg
        Else
            LastError = CodigoErro
            If Msg <> "" Then
                LastErrorDescription = Msg
            Else
                Select Case CodigoErro
                    Case 2, 14, 30
                        LastErrorDescription = "Arquivo de dados parece danificado"
                    Case 9
                        LastErrorDescription = "Fim de arquivo"
                    Case 4
                        LastErrorDescription = "Chave não encontrada"
                    Case 5
                        LastErrorDescription = "Registro duplicado. Um campo de chave única já possui o mesmo valor"
                    Case 3
                        LastErrorDescription = "Arquivo não foi aberto"
                    Case 85
                        LastErrorDescription = "Muitos acessos ao mesmo arquivo ao mesmo tempo na rede"
                    Case 12
                        LastErrorDescription = "Arquivo não existe ou está danificado"
                    Case 11
                        LastErrorDescription = "Caminho indicado para o arquivo parece inválido"
                    Case 8
                        LastErrorDescription = "Posição atual inválida para mover o registro atual. Use SeekRecord ou Get para posicionar antes de mover"
                    Case 86
                        LastErrorDescription = "Tabela de handles do btrieve cheia. Arquivos não estão sendo fechados corretamente. Reinicie o computador."
                End Select
            End If
        End If

        ObtemCodigoErroRetorno = (LastError = Ok)
    End Function

    Private Function ChaveNaoEncontrada(ByVal Status As Integer) As Boolean
        ' 4 and 9 are the statuses that ObtemCodigoErroRetorno describes as key not found and end
        ' of file. After a seek they leave LastError at 0 while the search still returns False.
        If Status = 4 Or Status = 9 Then ChaveNaoEncontrada = True Else ChaveNaoEncontrada = False
    End Function

    ''' <summary>
    ''' Keys come from the table's current record, so this must run while the table still holds the
    ''' row just exported into Obj. Adding a key that already exists in the Collection raises an
    ''' error.
    ''' </summary>
    Private Sub InsereObjColecaoResposta(ByVal result As Collection, ByVal Obj As Object)
        If result Is Nothing Then
            Exit Sub
        End If

        ' With no CollectionKeyField the unique field is the key, and a table without one adds the
        ' objects unkeyed.
        If CollectionKeyField = "" Then
            'Chave da tabela. Se não existe monta a tabela.
            If Table.UniqueFieldIndex <> -1 Then
                result.Add(Obj, CStr(Table.FieldValueByIndex(Table.UniqueFieldIndex)))
            Else
                result.Add(Obj)
            End If
        Else
            If VarType(Table.FieldValue(CollectionKeyField)) = VariantType.String Then
                result.Add(Obj, CStr(Table.FieldValue(CollectionKeyField)))
            Else
                result.Add(Obj, CStr(Table.FieldValue(CollectionKeyField)))
            End If
        End If
    End Sub
End Class
