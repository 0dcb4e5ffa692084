Imports ZenleTro.IMA


#Region " TBtrieveFielType "
''' <summary>
''' The first eleven members take the values 0 to 10 in order (TString 0, TInt32 1, TInt16 2, TByte
''' 3, TSingle 4, TDouble 5, TReverseDate 6, TBtrieveDate 7, TBtrieveTime 8, TNote 9, TDoubleDate
''' 10); every later name is an alias equal to one of them, so ToString on a value may return any
''' name that shares it.
''' </summary>
Public Enum TBtrieveFieldType
    TString = 0
    TInt32
    TInt16
    TByte
    TSingle
    TDouble
    TReverseDate
    TBtrieveDate
    TBtrieveTime
    TNote
    TDoubleDate
    ' Text of the field's size (006's TabelasDoctors names)
    btStrNullPad = TString
    ''' <summary>
    ''' Each alias compares equal to its base member, so Caracteres = TString is True and a Select
    ''' Case on TString also catches every string alias.
    ''' </summary>
    Caracteres = TString
    tBtrString = TString
    FT_STRING = TString
    btrfString = TString
    [String] = TString
    BString = TString
    Str = TString
    beTString = TString
    tbBinary = TString
    ' 2-byte integers
    btInteger = TInt16
    [Integer] = TInt16
    IntegerCurto = TInt16
    FT_INTEGER = TInt16
    [Short] = TInt16
    tBtrInteger = TInt16
    btrfShort = TInt16
    BInteger16 = TInt16
    Uword = TInt16
    ' 4-byte integers
    BInteger = TInt32
    Int = TInt32
    IntegerPuro = TInt32
    [Long] = TInt32
    FT_LONG = TInt32
    btInteger4bytes = TInt32
    tBtrLongInteger = TInt32
    btrfInteger = TInt32
    Word = TInt32
    ' 4-byte floats, money included
    Real = TSingle
    Flo = TSingle
    FT_SINGLE = TSingle
    Singles = TSingle
    btSingle = TSingle
    tBtrCurrency = TSingle
    TradeMoney = TSingle
    btrfMoney = TSingle
    ' 8-byte floats
    Doubles = TDouble
    ' 1 byte
    btByte = TByte
    ' 8-character dates stored yyyymmdd
    [Date] = TReverseDate
    LStr = TReverseDate
    Data = TReverseDate
    btDate6Bytes = TReverseDate
    btDate8Bytes = TReverseDate
    tBtrDate = TReverseDate
    btrfDate = TReverseDate
    tbDate = TReverseDate
    ' 4-byte Btrieve date and time
    tBtrBtrieveDate = TBtrieveDate
    tBtrTime = TBtrieveTime
    ' Long text at the end of the record
    Note = TNote
    Memo = TNote
    FT_MEMO = TNote
    Text = TNote
    btBlob = TNote
    BBlob = TNote
    btrfMemo = TNote
End Enum
#End Region

#Region " enumFlagsCampoTableDef "
''' <summary>
''' The four base values are separate bits, so they combine with Or; every alias equals one of those
''' bits, so AutoInc Or chavePrincipal is 2 Or 4 = 6.
''' </summary>
<Flags()> _
Public Enum enumFlagsCampoTableDef
    eTipoCampoChave = 1
    eTipoCampoAutoIncremento = 2
    eTipoCampoChaveUnica = 4
    eTipoCampoIncrementoManual = 8
    ' Key field (006's TabelasDoctors names)
    chaveDuplicada = eTipoCampoChave
    tBtrRepeatingDups = eTipoCampoChave
    HasChangeRange = eTipoCampoChave
    CaseInsensitive = eTipoCampoChave
    flagRequired = eTipoCampoChave
    _UNSIGNED_BINARY = eTipoCampoChave
    ' Auto-increment field
    IsAutoIncrement = eTipoCampoAutoIncremento
    AutoInc = eTipoCampoAutoIncremento
    flagAutoIncrement = eTipoCampoAutoIncremento
    DefAutoInc = eTipoCampoAutoIncremento
    _AUTO_INCREMENT = eTipoCampoAutoIncremento
    btfCampoAutoincremento = eTipoCampoAutoIncremento
    ' Unique field, found again by its key (Chave)
    chavePrincipal = eTipoCampoChaveUnica
    IsForeignKey = eTipoCampoChaveUnica
    ' Numbered by PribeVio from the last value of its key (Chave)
    IsUsed = eTipoCampoIncrementoManual
End Enum
#End Region

#Region " Collection of Fields "
''' <summary>
''' Keeps fields in a fixed array in insertion order, with a Hashtable from name to array slot; Add
''' writes the slot number into the field so that field and position stay linked.
''' </summary>
Public Class FieldCollection
    ''' <summary>
    ''' Name to slot lookup uses the Hashtable's default comparer, so it is case-sensitive; only
    ''' GetIndex uppercases the key before looking it up.
    ''' </summary>
    Private Keys As New Hashtable
    Private Values() As BtrieveField
    ''' <summary>
    ''' Count is both the number of fields and the next free slot; it is public and writable, so
    ''' changing it from outside moves where the next Add writes.
    ''' </summary>
    Public Count As Integer = 0

    Sub New(Optional ByVal Capacity As Integer = 200)
        ' ReDim Values(Capacity) makes Capacity + 1 slots (0 to Capacity), so the default 200
        ' holds 201 fields; the array never grows, so the next Add throws
        ' IndexOutOfRangeException.
        ReDim Values(Capacity)
    End Sub

    Public Sub Add(ByVal Key As String, ByVal Value As BtrieveField)
        ' Keys.Add runs first and throws ArgumentException on a duplicate name
        ' (ArgumentNullException on Nothing) before the field, the array or Count changes.
        Keys.Add(Key, Count)
        ' The stored slot is what BtrvTableDef.GetFieldIndex returns, so it must be set before
        ' Count moves on.
        Value.Index = Count
        Values(Count) = Value
        Count += 1
    End Sub

    ''' <summary>
    ''' Returns Nothing for a slot at or past Count; a negative Key passes the test and throws from
    ''' the array, and the setter silently ignores out-of-range slots.
    ''' </summary>
    Default Public Property Item(ByVal Key As Integer) As BtrieveField
        Get
            If Key < Count Then
                Return Values(Key)
            End If
            Return Nothing
        End Get
        Set(ByVal Value As BtrieveField)
            If Key < Count Then
                Values(Key) = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Looks up the name exactly as given; a missing key gives Nothing from the Hashtable, so the
    ''' result is Nothing. The setter replaces the slot but leaves the new field's Index unset.
    ''' </summary>
    Default Public Property Item(ByVal Key As String) As BtrieveField
        Get
            Dim o As Object = Keys.Item(Key)
            If o IsNot Nothing Then
                Return Item(CInt(o))
            End If
            Return Nothing
        End Get
        Set(ByVal Value As BtrieveField)
            Dim o As Object = Keys.Item(Key)
            If o IsNot Nothing Then
                Item(CInt(o)) = Value
            End If
        End Set
    End Property

    Public Function GetIndex(ByVal Key As String) As Integer
        ' Uppercasing here matches names stored uppercase by BtrvTableDef.AddField, so "nome"
        ' finds "NOME"; a Nothing key throws NullReferenceException.
        Dim V As Object = Keys(Key.ToUpper)
        If Not V Is Nothing Then
            Return CInt(V)
        End If
        Return -1
    End Function

    Public Function Contains(ByVal Key As String) As Boolean
        ' Uses the name as given, so Contains("nome") is False for a field stored as "NOME" while
        ' GetIndex("nome") still finds it.
        Return (Not Keys.Item(Key) Is Nothing)
    End Function

End Class
#End Region

#Region " Class Definition "
''' <summary>
''' Describes one table's record layout: AddField records each field's offset, size and storage type
''' in Fields, and AddIndex records key definitions in Indexes.
''' </summary>
Public Class BtrvTableDef

    Public Indexes As New ArrayList
    ''' <summary>
    ''' A capacity of 200 means the table takes at most 201 fields.
    ''' </summary>
    Public Fields As New FieldCollection(200)
    Public DefaultTableName As String
    Public DefaultFileName As String

    ''' <summary>
    ''' Takes a .NET type and derives the storage kind from its full name. Types outside the six
    ''' listed, such as DateTime, leave BtrieveType as BtrieveField sets it by default.
    ''' </summary>
    Public Sub AddField(ByVal FieldName As String, ByVal FieldType As System.Type, ByVal FieldOffSet As Integer, ByVal FieldSize As Integer)
        Dim NewField As New BtrieveField
        With NewField
            ' The uppercase name becomes the collection key, and Caption keeps the spelling the
            ' caller gave.
            .Name = FieldName.ToUpper
            .Size = FieldSize
            .SizeDisplay = FieldSize
            .Caption = FieldName
            .OffSet = FieldOffSet
            .Type = FieldType
            Select Case FieldType.FullName
                Case "System.String"
                    .BtrieveType = TBtrieveFieldType.TString
                Case "System.Int32"
                    .BtrieveType = TBtrieveFieldType.TInt32
                Case "System.Int16"
                    .BtrieveType = TBtrieveFieldType.TInt16
                Case "System.Byte"
                    .BtrieveType = TBtrieveFieldType.TByte
                Case "System.Single"
                    .BtrieveType = TBtrieveFieldType.TSingle
                Case "System.Double"
                    .BtrieveType = TBtrieveFieldType.TDouble
            End Select
        End With
        Me.Fields.Add(NewField.Name, NewField)
    End Sub

    Public Sub AddField(ByVal FieldName As String, ByVal FieldType As System.Type, ByVal FieldOffSet As Integer)
        AddField(FieldName, FieldType, FieldOffSet, 0)
    End Sub

    ''' <summary>
    ''' Main overload for storage kinds; it derives the .NET Type from the kind, for example TInt16
    ''' gives System.Int16 and TSingle gives System.Single.
    ''' </summary>
    Public Sub AddField(ByVal FieldName As String, ByVal FieldType As TBtrieveFieldType, ByVal FieldOffSet As Integer, ByVal FieldSize As Integer, ByVal Flags As enumFlagsCampoTableDef, ByVal Chave As Short)
        Dim NewField As New BtrieveField
        With NewField
            .Name = FieldName.ToUpper
            .Size = FieldSize
            .SizeDisplay = FieldSize
            .Caption = FieldName
            .OffSet = FieldOffSet
            .BtrieveType = FieldType
            .Flags = Flags
            .Chave = Chave
            Dim NewFieldType As System.Type
            Select Case FieldType
                Case TBtrieveFieldType.TString
                    NewFieldType = System.Type.GetType("System.String")
                Case TBtrieveFieldType.TReverseDate, TBtrieveFieldType.TDoubleDate
                    ' BtrvTable.DatesAsDateType is read when the field is added, so changing it
                    ' later does not retype fields already defined.
                    If BtrvTable.DatesAsDateType Then
                        NewFieldType = System.Type.GetType("System.DateTime")
                    Else
                        NewFieldType = System.Type.GetType("System.String")
                    End If
                    ' Date fields show 10 characters whatever FieldSize says; an 8-byte yyyymmdd
                    ' field still gets SizeDisplay 10.
                    .SizeDisplay = 10
                Case TBtrieveFieldType.TInt32
                    NewFieldType = System.Type.GetType("System.Int32")
                Case TBtrieveFieldType.TInt16
                    NewFieldType = System.Type.GetType("System.Int16")
                Case TBtrieveFieldType.TSingle
                    NewFieldType = System.Type.GetType("System.Single")
                Case TBtrieveFieldType.TDouble
                    NewFieldType = System.Type.GetType("System.Double")
                Case TBtrieveFieldType.TByte
                    NewFieldType = GetType(System.Byte)
                ' TBtrieveDate, TBtrieveTime and TNote fall through to String.
                Case Else
                    NewFieldType = System.Type.GetType("System.String")
            End Select
            .Type = NewFieldType
        End With
        Me.Fields.Add(NewField.Name, NewField)
    End Sub

    Public Sub AddField(ByVal FieldName As String, ByVal FieldType As TBtrieveFieldType, ByVal FieldOffSet As Integer, ByVal FieldSize As Integer, ByVal Flags As enumFlagsCampoTableDef)
        ' Chain of shorter overloads: missing Flags and Chave become 0, and a missing FieldSize
        ' becomes 0.
        AddField(FieldName, FieldType, FieldOffSet, FieldSize, Flags, 0)
    End Sub

    Public Sub AddField(ByVal FieldName As String, ByVal FieldType As TBtrieveFieldType, ByVal FieldOffSet As Integer, ByVal FieldSize As Integer)
        AddField(FieldName, FieldType, FieldOffSet, FieldSize, 0)
    End Sub

    Public Sub AddField(ByVal FieldName As String, ByVal FieldType As TBtrieveFieldType, ByVal FieldOffSet As Integer)
        AddField(FieldName, FieldType, FieldOffSet, 0)
    End Sub

    Public Sub AddIndex(ByVal IndexName As String, ByVal KeyNumber As Integer, ByVal ParamArray FieldNames() As String)
        ' Uppercases the ParamArray in place; when the caller passes its own array, that array's
        ' elements are changed too.
        For I As Integer = 0 To FieldNames.Length - 1
            FieldNames(I) = FieldNames(I).ToUpper
        Next
        ' CShort throws OverflowException for a KeyNumber above 32767 or below -32768.
        Indexes.Add(New BtrieveIndex(IndexName, FieldNames, CShort(KeyNumber)))
    End Sub

    Public Sub AddIndex(ByVal IndexName As String, ByVal ParamArray FieldNames() As String)
        ' The key number is the count of indexes already added, so indexes added only through this
        ' overload are numbered 0, 1, 2 in order.
        AddIndex(IndexName, Indexes.Count, FieldNames)
    End Sub

    Public Function GetField(ByVal fieldName As String) As BtrieveField

        ' GetIndex does the case-insensitive check; the indexer is then given the uppercased name,
        ' because it matches case exactly.
        If Fields.GetIndex(fieldName) <> -1 Then
            Return Fields(fieldName.ToUpper)
        Else
            Return Nothing
        End If

    End Function

    Public Function GetFieldIndex(ByVal fieldName As String) As Integer
        Dim tmpField As BtrieveField = GetField(fieldName)
        If tmpField Is Nothing = False Then
            ' Returns the slot that FieldCollection.Add wrote into the field, which is also its
            ' position in Fields.
            Return tmpField.Index
        Else
            Return -1
        End If

    End Function

    Public Function IsField(ByVal fieldName As String) As Boolean
        Return GetField(fieldName) IsNot Nothing
    End Function

End Class
#End Region
