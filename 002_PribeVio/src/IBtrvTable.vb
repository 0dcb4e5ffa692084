Imports ZenleTro.IMA

#Region " IBtrvTable "
''' <summary>
''' Contract for record-based table access: open a file, move through records or seek on a key, read
''' and write fields by name or index, limit navigation with key ranges, and write back changes.
''' </summary>
Public Interface IBtrvTable

    ReadOnly Property IsIndexed() As Boolean
    Property [FileName]() As String
    ReadOnly Property [FieldCount]() As Integer
    Default ReadOnly Property Item(ByVal Index As Integer) As String

    ''' <summary>
    ''' Both arguments may be omitted, and the mode then defaults to BtrvTable.eOpenMode.Normal.
    ''' </summary>
    Function Open(Optional ByVal pFileName As String = "", Optional ByVal pOpenMode As BtrvTable.eOpenMode = BtrvTable.eOpenMode.Normal) As Integer
    Property [IsOpen]() As Boolean
    Sub Close()

    Sub AddNew()
    Function Update() As Integer
    Function Insert() As Integer
    Function Delete() As Integer

    Function MoveFirst() As Integer
    Function MoveLast() As Integer
    Function MoveNext() As Integer
    Function MovePrevious() As Integer
    ''' <summary>
    ''' The comparison comes as the string op, and any number of values follow it as a ParamArray.
    ''' </summary>
    Function Seek(ByVal op As String, ByVal ParamArray Values() As Object) As Integer

    Property [EOF]() As Boolean

    ''' <summary>
    ''' Field metadata can be read by position or by name, and FieldIndex maps a name to its
    ''' position.
    ''' </summary>
    ReadOnly Property FieldType(ByVal Index As Integer) As System.Type
    ReadOnly Property FieldType(ByVal FieldName As String) As System.Type
    ReadOnly Property FieldSize(ByVal Index As Integer) As Integer
    ReadOnly Property FieldSize(ByVal FieldName As String) As Integer
    ReadOnly Property FieldBtrieveType(ByVal Index As Integer) As TBtrieveFieldType
    ReadOnly Property FieldBtrieveType(ByVal FieldName As String) As TBtrieveFieldType
    ReadOnly Property FieldIndex(ByVal Name As String) As Integer

    Property FieldValue(ByVal FieldName As String) As Object
    Property FieldValue(ByVal FieldIndex As Integer) As Object

    ReadOnly Property IsField(ByVal FieldName As String) As Boolean

    ''' <summary>
    ''' KeyNumber takes field names as Object values, while IsKey takes them as String; both take
    ''' them as ParamArray lists.
    ''' </summary>
    ReadOnly Property KeyNumber(ByVal ParamArray FieldName() As Object) As Integer
    ReadOnly Property IsKey(ByVal ParamArray FieldName() As String) As Boolean
    Property [IndexNumber]() As Short

    Property [LastError]() As Integer

    ''' <summary>
    ''' pRow is passed ByVal, but because it is an array reference, an implementation can still
    ''' write its elements.
    ''' </summary>
    Sub GetFieldValues(ByVal pRow() As Object)

    ''' <summary>
    ''' The single-bound forms default to inclusive, while the composite-key forms always take
    ''' Inclusive and accept fields either as parallel arrays or as one string plus values.
    ''' </summary>
    Sub SetRange(ByVal KeyField As String, ByVal VMin As Object, ByVal VMax As Object)
    Sub SetMinRange(ByVal KeyField As String, ByVal VMin As Object, Optional ByVal Inclusive As Boolean = True)
    Sub SetMaxRange(ByVal KeyField As String, ByVal VMax As Object, Optional ByVal Inclusive As Boolean = True)

    Sub SetMinRangeCompositeKey(ByVal VetField() As String, ByVal VetValues() As Object, ByVal Inclusive As Boolean)
    Sub SetMinRangeCompositeKey(ByVal Fields As String, ByVal Inclusive As Boolean, ByVal ParamArray Values() As Object)
    Sub SetMaxRangeCompositeKey(ByVal VetField() As String, ByVal VetValues() As Object, ByVal Inclusive As Boolean)
    Sub SetMaxRangeCompositeKey(ByVal Fields As String, ByVal Inclusive As Boolean, ByVal ParamArray Values() As Object)

    Sub SetRangeOn()
    Sub SetRangeOff()

    Sub Clear()

    Sub Dispose() 'Libera a Info.

End Interface
#End Region
