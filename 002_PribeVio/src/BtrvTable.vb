' Wraps one Btrieve file as a record cursor over the WBTRV32.DLL BTRCALL entry point. Open sends
' the open and stat calls and sizes the shared data buffer, then each navigation call has the
' engine fill Buffer and RetrieveValues decodes every field into Row by its offset and type.
' Callers read and change Row through FieldValue; Insert and Update encode Row back into Buffer
' through UpdateValues before the engine call. Seek builds KeyBuffer from the current index's
' fields, ranges kept in RangeField make navigation reject records through CheckRange, and OrderBy
' either switches index or builds a sorted list of record positions. Init (or the constructor with
' a table definition) must run before Open, and Open before any read, because Row and Buffer are
' sized there.
Imports System.Runtime.InteropServices
Imports System.Security
Imports System.Security.Permissions
Imports System.Text
Imports ZenleTro

Public Class BtrvTable
  Implements System.IDisposable
  Implements PribeVio.IBtrvTable

  ''' <summary>
  ''' Status codes compared against LastError. Range checks in this class report 9 as well, so a
  ''' caller sees the same code whether the engine ran out of keys or the next record fell outside
  ''' the active range.
  ''' </summary>
  Public Const cBtrieveErroFimArquivo As Integer = 4
  Public Const cBtrieveErroChaveNaoEncontrada As Integer = 9
  ''' <summary>
  ''' Starting value of VariableBufferSize in Init, replaced by the size of a TNote field when the
  ''' table definition has one.
  ''' </summary>
  Private Const DEFAULT_BUFFER_SIZE As Integer = 32000
  'Constants from Btrieve
  Private Const B_OPEN As Short = 0
  Private Const B_CLOSE As Short = 1
  Private Const B_INSERT As Short = 2
  Private Const B_UPDATE As Short = 3
  Private Const B_DELETE As Short = 4
  Private Const B_GET_EQUAL As Short = 5
  Private Const B_GET_NEXT As Short = 6
  Private Const B_GET_PREV As Short = 7
  Private Const B_GET_GREATER As Short = 8
  Private Const B_GET_GE As Short = 9
  Private Const B_GET_LESS As Short = 10
  Private Const B_GET_LE As Short = 11
  Private Const B_GET_FIRST As Short = 12
  Private Const B_GET_LAST As Short = 13
  Private Const B_STAT As Short = 15
  Private Const B_BEGIN_TRANSACTION As Short = 19
  Private Const B_END_TRANSACTION As Short = 20
  Private Const B_ABORTTRANSACTION As Short = 21
  Private Const B_GET_POSITION As Short = 22
  Private Const B_GET_DIRECT As Short = 23
  ''' <summary>
  ''' Set by VerificaFlagsEspeciaisTabela from the field flagged as unique key; Init leaves -1, ""
  ''' and -1 when no field carries that flag.
  ''' </summary>
  Public UniqueKeyIndex As Integer
  Public UniqueFieldName As String
  Public UniqueFieldIndex As Integer
  ''' <summary>
  ''' Filled only by UpdateValues, with the offending value and field name, when encoding a Row
  ''' value fails.
  ''' </summary>
  Public LastErrorDescription As String

  Public Enum DestinationBuffer
    btrDataBuffer
    btrKeyBuffer
  End Enum
  Public Enum EditModes
    btrEdit
    btrAddNew
  End Enum
  Public Enum enumErrors
    eErrorInvalidFieldValue = -1
  End Enum

  ''' <summary>
  ''' Position block: the same array is handed to every per-file call so the engine can keep the
  ''' open file and cursor between Open, the reads, the writes and Close.
  ''' </summary>
  Private PBlock(127) As Byte
  ''' <summary>
  ''' Shared data buffer for reads and writes; Open reallocates it, so this size only matters before
  ''' Open. Field values live at each field's OffSet inside it.
  ''' </summary>
  Private Buffer(1000) As Byte
  ''' <summary>
  ''' Key buffer of 257 bytes; most calls declare 255 as its length, while Seek passes the summed
  ''' size of the index fields.
  ''' </summary>
  Private KeyBuffer(256) As Byte
  Private BufferJaCriado As Boolean
  ''' <summary>
  ''' One value per field in TableDef.Fields order, sized by Open; Clear and the FieldValue
  ''' accessors index it, so they need Open first.
  ''' </summary>
  Private Row() As Object
  Private Field As BtrieveField
  ''' <summary>
  ''' Only RecordSize and NRecords are filled, by Open from the raw stat bytes.
  ''' </summary>
  Private FileInfo As New TFileInfo(15)
  Private RangeMin As Boolean
  Private RangeMax As Boolean
  ''' <summary>
  ''' Bounds checked by CheckRange; RangeMin and RangeMax switch the lower and upper comparisons on
  ''' for every entry at once.
  ''' </summary>
  Private RangeField As New List(Of TRange)
  ''' <summary>
  ''' Scratch fields shared by several methods (the For loops of Init and CopyFieldToBuffer both use
  ''' i), so one instance must not be used from two threads at once.
  ''' </summary>
  Private i As Integer
  Private Aux As Integer
  Private OffSet As Integer
  ''' <summary>
  ''' Targets and sources of the raw memory copies that move numbers in and out of the byte buffers.
  ''' </summary>
  Private VSingle As Single
  Private VDouble As Double
  Private VInt16 As Short
  Private VInt32 As Integer
  Private VDate As Date
  Private BufferLength As Integer
  Private StrAux As New StringBuilder
  ''' <summary>
  ''' When not Nothing, MoveFirst and MoveLast only move PosicaoLista instead of calling the engine.
  ''' Keys are built by OrderBy and values are record positions from Position.
  ''' </summary>
  Private ListaOrdenada As SortedDictionary(Of String, Integer) = Nothing
  Private PosicaoLista As Integer
  ''' <summary>
  ''' Field name to field index, built by Init; ExportToObject and ImportFromObject look names up
  ''' upper-cased, matching the upper-cased names AddField stores.
  ''' </summary>
  Private ListaCampos As Hashtable
  Private VariableBufferSize As Long
  ''' <summary>
  ''' Set by VerificaFlagsEspeciaisTabela; Insert then fills the flagged field from the last key on
  ''' index ChaveIncrementoManual.
  ''' </summary>
  Private TabelaPossuiCampoIncrementoManual As Boolean
  Private IndiceCampoChaveIncrementoManual As Integer
  Private ChaveIncrementoManual As Short
  Private mvarBOF As Boolean
  Private mvarDataChanged As Boolean
  Private mvarEOF As Boolean
  Private mvarEditMode As EditModes
  Private mvarEnableEvents As Boolean
  Private mvarFileName As String
  Private mvarIndexNumber As Short
  Private mvarIndexPosition As Integer
  Private mvarIsOpen As Boolean
  Private mvarIsVariableLength As Boolean
  Private mvarKeyField As String
  Private mvarLastError As Integer
  Private mvarNoMatch As Boolean
  Private mvarOpenMode As eOpenMode
  ''' <summary>
  ''' mvarRecordSize is the in/out length given to the engine: reads reset it to BufferLength so the
  ''' engine sees the full capacity, and after a read it holds the returned length that the
  ''' variable-length note decoding uses.
  ''' </summary>
  Private mvarPosition As Integer
  Private mvarTableDef As BtrvTableDef
  Private mvarRecordSize As Integer
  ''' <summary>
  ''' Record size reported by stat at Open; for variable-length files it is the fixed part that
  ''' precedes the note.
  ''' </summary>
  Private mvarRecordSizeFixed As Integer
  Private mvarNumberOfRecords As Long
  Private mvarOwnerName As String

  ''' <summary>
  ''' Every BtrCall overload binds the same entry point and differs only in how the data and key
  ''' buffers are marshaled. This one passes the key as an ANSI string with a Short length; Open and
  ''' Close use it to send the file name, and the transaction calls send no buffers.
  ''' </summary>
  <DllImport("WBTRV32.DLL", EntryPoint:="BTRCALL", CharSet:=CharSet.Ansi), SuppressUnmanagedCodeSecurity(), SecurityPermission(SecurityAction.Assert, UnmanagedCode:=True)> _
  Public Shared Function BtrCall(ByVal OP As Short, ByVal Pb() As Byte, ByVal DataBuf() As Byte, ByRef DataBufLen As Short, ByVal KeyBuf As String, ByVal KeyBufLen As Short, ByVal KeyNum As eOpenMode) As Short
  End Function
  ''' <summary>
  ''' Byte-array overload used for record reads and writes; DataBufLen is ByRef so the engine can
  ''' write back the length it returned.
  ''' </summary>
  <DllImport("WBTRV32.DLL", EntryPoint:="BTRCALL", CharSet:=CharSet.Ansi), SuppressUnmanagedCodeSecurity(), SecurityPermission(SecurityAction.Assert, UnmanagedCode:=True)> _
  Private Shared Function BtrCall(ByVal OP As Short, ByVal Pb() As Byte, ByVal DataBuf() As Byte, ByRef DataBufLen As Integer, ByVal KeyBuf() As Byte, ByVal KeyBufLen As Short, ByVal KeyNum As Short) As Short
  End Function
  ''' <summary>
  ''' Marshals the data buffer as a TFileInfo structure that the engine writes into.
  ''' </summary>
  <DllImport("WBTRV32.DLL", EntryPoint:="BTRCALL", CharSet:=CharSet.Ansi), SuppressUnmanagedCodeSecurity(), SecurityPermission(SecurityAction.Assert, UnmanagedCode:=True)> _
  Private Shared Function BtrCall(ByVal OP As Short, ByVal Pb() As Byte, <Out()> ByVal DataBuf As TFileInfo, ByRef DataBufLen As Integer, ByVal KeyBuf() As Byte, ByVal KeyBufLen As Short, ByVal KeyNum As Short) As Short
  End Function
  ''' <summary>
  ''' The data buffer is an Integer by reference, so the 4-byte record position is written straight
  ''' into it, as the Position getter does.
  ''' </summary>
  <DllImport("WBTRV32.DLL", EntryPoint:="BTRCALL", CharSet:=CharSet.Ansi), SuppressUnmanagedCodeSecurity(), SecurityPermission(SecurityAction.Assert, UnmanagedCode:=True)> _
  Private Shared Function BtrCall(ByVal OP As Short, ByVal Pb() As Byte, ByRef Pos As Integer, ByRef DataBufLen As Integer, ByVal KeyBuf() As Byte, ByVal KeyBufLen As Short, ByVal KeyNum As Short) As Short
  End Function

  ''' <summary>
  ''' RtlMoveMemory with ByRef arguments: passing Buffer(OffSet) passes that element's address, so
  ''' raw bytes move between the array and a numeric variable in machine byte order. The count must
  ''' fit inside the array from that offset.
  ''' </summary>
  Private Declare Sub CopyMemByteArray Lib "kernel32" Alias "RtlMoveMemory" (ByRef bytDestination As Single, ByRef bytSource As Byte, ByVal ByValintNumberOfBytes As Integer)
  Private Declare Sub CopyMemByteArray Lib "kernel32" Alias "RtlMoveMemory" (ByRef bytDestination As Integer, ByRef bytSource As Byte, ByVal ByValintNumberOfBytes As Integer)
  Private Declare Sub CopyMemByteArray Lib "kernel32" Alias "RtlMoveMemory" (ByRef bytDestination As Double, ByRef bytSource As Byte, ByVal ByValintNumberOfBytes As Integer)
  Private Declare Sub CopyMemByteArray Lib "kernel32" Alias "RtlMoveMemory" (ByRef bytDestination As Byte, ByRef bytSource As Single, ByVal ByValintNumberOfBytes As Integer)
  Private Declare Sub CopyMemByteArray Lib "kernel32" Alias "RtlMoveMemory" (ByRef bytDestination As Byte, ByRef bytSource As Double, ByVal ByValintNumberOfBytes As Integer)
  Private Declare Sub CopyMemByteArray Lib "kernel32" Alias "RtlMoveMemory" (ByRef bytDestination As Byte, ByRef bytSource As Integer, ByVal ByValintNumberOfBytes As Integer)
  Private Declare Sub CopyMemByteArray Lib "kernel32" Alias "RtlMoveMemory" (ByRef bytDestination As Byte, ByRef bytSource As Short, ByVal ByValintNumberOfBytes As Integer)
  Private Declare Sub CopyMemByteArray Lib "kernel32" Alias "RtlMoveMemory" (ByRef bytDestination As Short, ByRef bytSource As Byte, ByVal ByValintNumberOfBytes As Integer)

  ''' <summary>
  ''' Shared by all instances: when True, reverse-date fields decode to Date (Date.MinValue when
  ''' blank) and range bounds on them are converted to Date; when False both are handled as
  ''' "dd/mm/yyyy" text.
  ''' </summary>
  Public Shared DatesAsDateType As Boolean = True

  ''' <summary>
  ''' Transaction calls are Shared and pass no position block, so they act for the engine session
  ''' rather than one table; each returns the engine status.
  ''' </summary>
  Public Shared Function BeginTransaction() As Integer
    BeginTransaction = BtrCall(B_BEGIN_TRANSACTION, Nothing, Nothing, CType(0, Short), vbNullString, 0, eOpenMode.Normal)
  End Function
  Public Shared Function EndTransaction() As Integer
    EndTransaction = BtrCall(B_END_TRANSACTION, Nothing, Nothing, CType(0, Short), vbNullString, 0, eOpenMode.Normal)
  End Function
  Public Shared Function AbortTransaction() As Integer
    AbortTransaction = BtrCall(B_ABORTTRANSACTION, Nothing, Nothing, CType(0, Short), vbNullString, 0, eOpenMode.Normal)
  End Function
  ''' <summary>
  ''' BOF, EOF and NoMatch start True, so a fresh instance reads as having no current record until a
  ''' read succeeds.
  ''' </summary>
  Public Sub New()
    mvarBOF = True
    mvarDataChanged = False
    mvarEOF = True
    mvarEnableEvents = True
    mvarIndexNumber = 0
    mvarIndexPosition = 0
    mvarIsOpen = False
    mvarLastError = 0
    mvarNoMatch = True
    mvarOpenMode = eOpenMode.Normal
  End Sub
  Public Sub New(ByVal FileName As String, Optional ByVal TableDef As BtrvTableDef = Nothing)
    Me.New()
    Init(FileName, TableDef)
  End Sub
  ''' <summary>
  ''' Resets per-table settings for FileName and, when given, a new definition; without one the
  ''' current definition stays. ListaCampos.Add throws ArgumentException when two fields share a
  ''' name.
  ''' </summary>
  Public Sub Init(ByVal FileName As String, Optional ByVal TableDef As BtrvTableDef = Nothing)
    mvarFileName = FileName
    If Not TableDef Is Nothing Then mvarTableDef = TableDef
    BufferJaCriado = False
    VariableBufferSize = DEFAULT_BUFFER_SIZE
    UniqueKeyIndex = -1
    UniqueFieldName = ""
    UniqueFieldIndex = -1
    TabelaPossuiCampoIncrementoManual = False
    IndiceCampoChaveIncrementoManual = 0
    ChaveIncrementoManual = 0
    ' Runs before the loop; it reads through the TableDef property, which creates an empty
    ' definition when none was set, so mvarTableDef is no longer Nothing below.
    VerificaFlagsEspeciaisTabela()

    ListaCampos = New Hashtable
    'Criar um Hashtable para buscar os indices dos campos
    For i = 0 To mvarTableDef.Fields.Count - 1
      ' If several TNote fields exist, the size of the last one is what stays.
      If mvarTableDef.Fields(i).BtrieveType = TBtrieveFieldType.TNote Then
        Me.VariableBufferSize = mvarTableDef.Fields(i).Size
      End If
      ListaCampos.Add(mvarTableDef.Fields(i).Name, i)
    Next i
  End Sub
  ''' <summary>
  ''' Clear writes into Row and Buffer, so AddNew also requires a prior Open.
  ''' </summary>
  Public Sub AddNew() Implements PribeVio.IBtrvTable.AddNew
    mvarEditMode = EditModes.btrAddNew
    mvarDataChanged = False
    Clear()
  End Sub
  ''' <summary>
  ''' Blanks the current record: text, reverse-date and note fields become "" in Row and spaces in
  ''' Buffer, every other type becomes 0 and zero bytes. Example: a 10-byte string at offset 4 fills
  ''' Buffer(4) to Buffer(13) with spaces.
  ''' </summary>
  Public Sub Clear() Implements PribeVio.IBtrvTable.Clear
    Dim BtrieveField As BtrieveField
    Dim i, j As Integer
    Dim BufferOffSet As Integer

    BufferOffSet = 0
    For j = 0 To FieldCount - 1
      BtrieveField = TableDef.Fields(j)
      Select Case BtrieveField.BtrieveType
        Case TBtrieveFieldType.TString, TBtrieveFieldType.TReverseDate, TBtrieveFieldType.TNote
          'Aqui tem que acessar o buffer de dados, e inicializar com vazios
          Row(j) = ""
          For i = BtrieveField.OffSet To BtrieveField.OffSet + BtrieveField.Size - 1
            Buffer(i) = Asc(" "c)
          Next i
        Case Else
          Row(j) = 0
          For i = BtrieveField.OffSet To BtrieveField.OffSet + BtrieveField.Size - 1
            Buffer(i) = 0
          Next i
      End Select
      BufferOffSet += BtrieveField.Size
    Next j
  End Sub
  ''' <summary>
  ''' Returns True for every table.
  ''' </summary>
  Public ReadOnly Property IsIndexed() As Boolean Implements PribeVio.IBtrvTable.IsIndexed
    Get
      Return True
    End Get
  End Property

  ''' <summary>
  ''' Opens the file with ModoAbertura as the key-number argument: pOpenMode when it is not Normal,
  ''' otherwise the OpenMode property. A 1921-byte buffer is used for the open and stat calls; after
  ''' stat the buffer is resized to the record size (or the larger variable-length size) and
  ''' BufferLength is recorded for later reads.
  ''' </summary>
  <SecurityPermission(SecurityAction.Assert, UnmanagedCode:=True)> _
  Public Function Open(Optional ByVal pFileName As String = "", Optional ByVal pOpenMode As eOpenMode = eOpenMode.Normal) As Integer Implements PribeVio.IBtrvTable.Open

    'cria um array com o tamanho da quantidade total de campos, para armazenar os valores lidos
    ReDim Row(TableDef.Fields.Count - 1)

    If pFileName <> "" Then
      mvarFileName = pFileName
    End If
    ReDim Buffer(1920)

    Dim ModoAbertura As eOpenMode = OpenMode
    If pOpenMode <> eOpenMode.Normal Then ModoAbertura = pOpenMode
    mvarLastError = BtrCall(B_OPEN, PBlock, Buffer, CType(Buffer.Length, Short), mvarFileName, mvarFileName.Length, ModoAbertura)

    If mvarLastError = 0 Then
      ' The stat status replaces the open status, so IsOpen and the returned value reflect both
      ' calls.
      mvarLastError = BtrCall(B_STAT, PBlock, Buffer, 1920, KeyBuffer, KeyBuffer.Length, 0)
      ' Two bytes read as a little-endian number. Example: bytes 52 and 1 give 52 + 1 * 256 = 308.
      FileInfo.RecordSize = Buffer(0) + Buffer(1) * 256
      ' Four bytes read little-endian. Example: bytes 16, 39, 0, 0 give 16 + 39 * 256 = 10000
      ' records.
      FileInfo.NRecords = Buffer(6) + Buffer(7) * 256 + Buffer(8) * 65536 + Buffer(9) * 16777216
      Me.mvarNumberOfRecords = FileInfo.NRecords
      ' Bit 0 of the flags word at bytes 10 and 11 marks a variable-length file, which gets the
      ' large buffer for the note that follows the fixed part.
      If ((Buffer(10) + Buffer(11) * 256) And 1) = 1 Then
        mvarIsVariableLength = True
        ReDim Buffer(57000)
      Else
        mvarIsVariableLength = False
        ' ReDim takes the upper bound, so a record size of 308 gives a 309-byte buffer.
        ReDim Buffer(CInt(FileInfo.RecordSize))
      End If
      mvarRecordSizeFixed = FileInfo.RecordSize
      mvarRecordSize = mvarRecordSizeFixed
      BufferJaCriado = True
    End If
    ' Recorded even when the open fails; every read resets mvarRecordSize to this value before
    ' calling the engine.
    BufferLength = Buffer.Length
    mvarIsOpen = (mvarLastError = 0)
    Return mvarLastError
  End Function
  <SecurityPermission(SecurityAction.Assert, UnmanagedCode:=True)> _
  Public Function OpenTable(Optional ByVal pFileName As String = "", Optional ByVal pOpenMode As eOpenMode = eOpenMode.Normal) As Integer
    Return Open(pFileName, pOpenMode)
  End Function

  ''' <summary>
  ''' Sends close only while IsOpen is True, using the OpenMode property as the key-number argument.
  ''' A failed close leaves IsOpen True, so Dispose or another Close can try again.
  ''' </summary>
  Public Sub Close() Implements PribeVio.IBtrvTable.Close
    If mvarIsOpen Then
      mvarLastError = BtrCall(B_CLOSE, PBlock, Buffer, CType(0, Short), mvarFileName, mvarFileName.Length, mvarOpenMode)
      If mvarLastError = 0 Then
        mvarIsOpen = False
      End If
    End If
  End Sub
  Public Sub CloseTable()
    Me.Close()
  End Sub
  ''' <summary>
  ''' Without a sorted list and without a lower bound, reads the first record of the current index
  ''' and rejects it with 9 if it is above an upper bound. With a lower bound it seeks to it with
  ''' "&gt;=" or "&gt;" taken from the first range entry. Success decodes Row and sets BOF True, EOF
  ''' False and edit mode.
  ''' </summary>
  Public Function MoveFirst() As Integer Implements PribeVio.IBtrvTable.MoveFirst
    mvarRecordSize = BufferLength

    If Not Me.ListaOrdenada Is Nothing Then
      Me.PosicaoLista = 0
    Else
      If Not RangeMin Then
        mvarLastError = BtrCall(B_GET_FIRST, PBlock, Buffer, mvarRecordSize, KeyBuffer, 255, mvarIndexNumber)
        ' Example: only an upper bound Codigo <= 5 and a first record with Codigo 8 gives 9 and no
        ' decoded record.
        If mvarLastError = 0 AndAlso RangeMax AndAlso Not CheckRange() Then
          mvarLastError = cBtrieveErroChaveNaoEncontrada
        End If
      Else
        If RangeField.Count = 1 Then
          ' Example: a min of 10, inclusive, becomes Seek(">=", 10), which lands on the first key
          ' at or above 10.
          mvarLastError = Seek(IIf(RangeField(0).MinInclusive, ">=", ">"), RangeField(0).MinValue)
          If mvarLastError = 0 Then
            If Not CheckRange() Then
              mvarLastError = cBtrieveErroChaveNaoEncontrada
            End If
          End If
        ElseIf RangeField.Count > 1 Then
          ' Composite bounds are passed to Seek in RangeField order, and Seek lays them into the
          ' index fields in index order, so the range entries must follow the index's field order.
          Dim vet(RangeField.Count - 1) As Object
          For i As Integer = 0 To RangeField.Count - 1
            vet(i) = Me.RangeField(i).MinValue
          Next
          mvarLastError = Seek(IIf(RangeField(0).MinInclusive, ">=", ">"), vet)
          If mvarLastError = 0 Then
            If Not CheckRange() Then
              mvarLastError = cBtrieveErroChaveNaoEncontrada
            End If
          End If
        End If
      End If
    End If

    If mvarLastError = 0 Then
      RetrieveValues()
      mvarBOF = True
      mvarEOF = False
      mvarEditMode = EditModes.btrEdit
      Me.PosicaoLista = 0
    End If
    Return mvarLastError
  End Function
  ''' <summary>
  ''' Mirror of MoveFirst from the other end: the last record of the current index, or a seek to the
  ''' upper bound with "&lt;=" or "&lt;". On success BOF and EOF both become False.
  ''' InsereValorCampoIncrementoManual uses it to find the highest key.
  ''' </summary>
  Public Function MoveLast() As Integer Implements PribeVio.IBtrvTable.MoveLast
    mvarRecordSize = BufferLength
    If Not Me.ListaOrdenada Is Nothing Then
      Me.PosicaoLista = Me.ListaOrdenada.Count - 1
    Else
      If Not RangeMax Then
        mvarLastError = BtrCall(B_GET_LAST, PBlock, Buffer, mvarRecordSize, KeyBuffer, 255, mvarIndexNumber)
        If mvarLastError = 0 AndAlso RangeMin AndAlso Not CheckRange() Then
          mvarLastError = cBtrieveErroChaveNaoEncontrada
        End If
      Else
        If RangeField.Count = 1 Then
          mvarLastError = Seek(IIf(RangeField(0).MaxInclusive, "<=", "<"), RangeField(0).MaxValue)
          If mvarLastError = 0 Then
            If Not CheckRange() Then
              mvarLastError = cBtrieveErroChaveNaoEncontrada
            End If
          End If
        ElseIf RangeField.Count > 1 Then
          Dim vet(RangeField.Count - 1) As Object
          For i As Integer = 0 To RangeField.Count - 1
            vet(i) = Me.RangeField(i).MaxValue
          Next
          mvarLastError = Seek(IIf(RangeField(0).MaxInclusive, "<=", "<"), vet)
          If mvarLastError = 0 Then
            If Not CheckRange() Then
              mvarLastError = cBtrieveErroChaveNaoEncontrada
            End If
          End If
        End If
      End If
    End If
    If mvarLastError = 0 Then
      RetrieveValues()
      mvarEOF = False
      mvarBOF = False
      mvarEditMode = EditModes.btrEdit
    End If
    Return mvarLastError
  End Function
  ''' <summary>
  ''' Reads the next record of the current index. When a range is active and that record fails
  ''' CheckRange, the engine is stepped back one record so the cursor stays on the last in-range
  ''' record, and 9 is returned with Row left as it was. Any nonzero status sets EOF. The sorted
  ''' list is not consulted.
  ''' </summary>
  Public Function MoveNext() As Integer Implements PribeVio.IBtrvTable.MoveNext
    mvarRecordSize = BufferLength
    mvarLastError = BtrCall(B_GET_NEXT, PBlock, Buffer, mvarRecordSize, KeyBuffer, 255, mvarIndexNumber)
    If mvarLastError = 0 And (RangeMin Or RangeMax) Then
      If Not CheckRange() Then
        'Verifica se a faixa esta ultrapassada
        'Le o registro anterior
        mvarRecordSize = BufferLength
        ' The status of this step back is discarded; the returned status is 9 either way.
        mvarLastError = BtrCall(B_GET_PREV, PBlock, Buffer, mvarRecordSize, KeyBuffer, 255, mvarIndexNumber)
        'Apenas para nao recuperar os valores do registro
        mvarLastError = cBtrieveErroChaveNaoEncontrada
      End If
    End If
    If mvarLastError = 0 Then
      RetrieveValues()
    Else
      mvarEOF = True
    End If
    Return mvarLastError
  End Function
  ''' <summary>
  ''' Reads the previous record. If it fails CheckRange, MoveNext steps forward again, which
  ''' redecodes that record into Row, and 9 is returned. CheckRange with no ranges returns True, so
  ''' without ranges only the engine status counts. Any failure sets BOF.
  ''' </summary>
  Public Function MovePrevious() As Integer Implements PribeVio.IBtrvTable.MovePrevious
    mvarRecordSize = BufferLength
    LastError = BtrCall(B_GET_PREV, PBlock, Buffer, mvarRecordSize, KeyBuffer, 255, mvarIndexNumber)

    If mvarLastError = 0 Then
      If Not CheckRange() Then
        MoveNext()
        mvarLastError = cBtrieveErroChaveNaoEncontrada
      End If
    End If

    If LastError = 0 Then
      RetrieveValues()
      mvarEOF = False
      mvarBOF = False
      mvarEditMode = EditModes.btrEdit
    Else
      mvarBOF = True
    End If
    Return mvarLastError

  End Function
  ''' <summary>
  ''' Lays the values into KeyBuffer in index field order and sends the key length of the whole
  ''' index, not only of the given values. Example: an index (Codigo Int32, Data reverse date) gives
  ''' 4 + 8 = 12; Seek("=", 7) has fewer values than fields, so it uses greater-or-equal with Data
  ''' left as spaces and lands on the first record with Codigo 7 or above. Another op string makes
  ''' no engine call and keeps the previous status.
  ''' </summary>
  Public Function Seek(ByVal op As String, ByVal ParamArray Values() As Object) As Integer Implements PribeVio.IBtrvTable.Seek

    Dim TotalSizes As Integer = CopyValuesToKeyBuffer(Values)

    mvarRecordSize = BufferLength
    Select Case op
      Case "="
        If CType(Me.TableDef.Indexes(Me.mvarIndexPosition), BtrieveIndex).Fields.Length = Values.Length Then
          'Chave completa, pode usar op de igual.
          LastError = BtrCall(B_GET_EQUAL, PBlock, Buffer, mvarRecordSize, KeyBuffer, TotalSizes, mvarIndexNumber)
        Else
          'Chave incompleta, nao pode usar igual
          LastError = BtrCall(B_GET_GE, PBlock, Buffer, mvarRecordSize, KeyBuffer, TotalSizes, mvarIndexNumber)
        End If
      Case ">"
        LastError = BtrCall(B_GET_GREATER, PBlock, Buffer, mvarRecordSize, KeyBuffer, TotalSizes, mvarIndexNumber)
      Case "<"
        LastError = BtrCall(B_GET_LESS, PBlock, Buffer, mvarRecordSize, KeyBuffer, TotalSizes, mvarIndexNumber)
      Case "<="
        LastError = BtrCall(B_GET_LE, PBlock, Buffer, mvarRecordSize, KeyBuffer, TotalSizes, mvarIndexNumber)
      Case ">="
        LastError = BtrCall(B_GET_GE, PBlock, Buffer, mvarRecordSize, KeyBuffer, TotalSizes, mvarIndexNumber)
    End Select
    ' A found record outside the active range returns 9 without refreshing Row; otherwise Row is
    ' decoded and EOF cleared, while BOF is left unchanged.
    If mvarLastError = 0 Then
      'Verifica o range
      If Not CheckRange() Then
        mvarLastError = cBtrieveErroChaveNaoEncontrada
      End If
      If mvarLastError = 0 Then
        'Le os valores
        RetrieveValues()
        mvarEditMode = EditModes.btrEdit
        mvarEOF = False
      End If
    End If
    Return mvarLastError
  End Function
  Public Function SeekRecord(ByVal op As String, ByVal ParamArray Values() As Object) As Integer
    Return Seek(op, Values)
  End Function

  ''' <summary>
  ''' Objetivo: Executar uma consulta no banco de dados ordenada por um ou mais campos.
  '''           Parecido com a instrucao ORDER BY da linguagem SQL.
  '''           Se a instrução ORDER BY existir para uma chave disponível no banco de dados,
  '''           o índice é aberto e a consulta retorna em ordem crescente.
  '''           Caso contrário, é criada uma lista temporária ordenada
  '''           percorrendo a tabela, é uma operação cara.
  ''' </summary>
  ''' <param name="SortFields">ex.: Codigo,Data,Periodo. Recebe nomes de campos separados por virgula</param>
  Public Sub OrderBy(ByVal SortFields As String)
    Dim vetFields() As String
    Dim iIndiceOrdenacao As Integer
    Dim strKey As String
    Dim i As Integer

    ' Names are split without trimming, so "Codigo, Data" keeps a leading space on the second name
    ' and matches no index field.
    vetFields = SortFields.Split(","c)

    ' -1 means no index whose field names, joined, equal or start with the joined sort names.
    iIndiceOrdenacao = Me.KeyNumber(vetFields)

    If iIndiceOrdenacao <> -1 Then
      Me.IndexNumber = iIndiceOrdenacao
    Else
      'Constroi chave temporaria
      If Not Me.ListaOrdenada Is Nothing Then
        Me.ListaOrdenada.Clear()
      Else
        Me.ListaOrdenada = New SortedDictionary(Of String, Integer)
      End If
      ' The list is detached while the file is scanned, so MoveFirst and MoveNext walk the engine
      ' instead of the list; it is put back when the scan ends.
      Dim NovaLista As SortedDictionary(Of String, Integer) = Me.ListaOrdenada
      Me.ListaOrdenada = Nothing
      Me.MoveFirst()
      While Not Me.EOF
        'Verifica o Range Caso ela esteja sendo usado.
        If CheckRange() Then
          strKey = ""
          For i = 0 To vetFields.Length - 1
            ' Each field value is followed by "|", and the position ends the key, which keeps keys
            ' unique; SortedDictionary.Add throws on a duplicate. Example: Codigo 7 and Data
            ' "01/02/2020" at position 4096 give "7|01/02/2020|4096". Keys sort as text, so "10"
            ' comes before "9".
            strKey &= Me.FieldValue(vetFields(i)) & "|"
          Next
          ' Position calls the engine for the current record's position, and that same number is
          ' stored as the value, so a record can be read again later by assigning it to Position.
          strKey &= Me.Position
          NovaLista.Add(strKey, Me.Position)
        End If
        Me.MoveNext()
      End While
      Me.ListaOrdenada = NovaLista

    End If

  End Sub
  ''' <summary>
  ''' Encodes every Row value into Buffer, then rewrites the record the position block is on, so a
  ''' successful read must come first. An encoding failure returns -1 with no engine call. For a
  ''' variable-length file the length is the fixed part plus the text length of the last field, so
  ''' the note must be the last field.
  ''' </summary>
  Public Function Update() As Integer Implements PribeVio.IBtrvTable.Update
    mvarLastError = 0
    If Not UpdateValues() Then
      Return mvarLastError
    End If

    If mvarIsVariableLength Then
      ' Example: a fixed size of 200 and a 30-character note give 230.
      mvarRecordSize = mvarRecordSizeFixed + Me.Row(FieldCount - 1).ToString.Length
    Else
      mvarRecordSize = mvarRecordSizeFixed
    End If

    mvarLastError = BtrCall(B_UPDATE, PBlock, Buffer, mvarRecordSize, KeyBuffer, 255, -1)

    If mvarLastError = 0 Then
      mvarDataChanged = False
    End If
    Return mvarLastError
  End Function
  ''' <summary>
  ''' The manual-increment step can call MoveLast, which moves the cursor and overwrites Buffer; Row
  ''' is restored afterwards and UpdateValues then rewrites Buffer from Row, so the inserted bytes
  ''' come from Row.
  ''' </summary>
  Public Function Insert() As Integer Implements PribeVio.IBtrvTable.Insert
    If Me.TabelaPossuiCampoIncrementoManual Then
      Me.InsereValorCampoIncrementoManual()
    End If

    If Not UpdateValues() Then
      Return mvarLastError
    End If
    If mvarIsVariableLength Then
      mvarRecordSize = mvarRecordSizeFixed + Me.Row(FieldCount - 1).ToString.Length
    Else
      mvarRecordSize = mvarRecordSizeFixed
    End If

    mvarLastError = BtrCall(B_INSERT, PBlock, Buffer, mvarRecordSize, KeyBuffer, 255, -1)

    If mvarLastError = 0 Then
      mvarDataChanged = False
    End If
    Return mvarLastError
  End Function
  ''' <summary>
  ''' Deletes the record the position block is on. Row is not encoded here; it only supplies the
  ''' note length for variable-length files.
  ''' </summary>
  Public Function Delete() As Integer Implements PribeVio.IBtrvTable.Delete
    If mvarIsVariableLength Then
      mvarRecordSize = mvarRecordSizeFixed + Me.Row(FieldCount - 1).ToString.Length
    Else
      mvarRecordSize = mvarRecordSizeFixed
    End If
    mvarLastError = BtrCall(B_DELETE, PBlock, Buffer, mvarRecordSize, KeyBuffer, 255, -1)
    If mvarLastError = 0 Then
      mvarDataChanged = False
    End If
    Return mvarLastError
  End Function

  ''' <summary>
  ''' pRow must have at least as many elements as Row; the field values are copied by reference.
  ''' </summary>
  Public Sub GetFieldValues(ByVal pRow() As Object) Implements PribeVio.IBtrvTable.GetFieldValues
    Array.Copy(Row, pRow, Row.Length)
  End Sub

  ''' <summary>
  ''' Row values joined in field order. Example: 7 and "ABC" with ";" give "7;ABC".
  ''' </summary>
  Public Function GetFieldValuesString(ByVal Separador As String) As String
    Return Join(Row, Separador)
  End Function

  ''' <summary>
  ''' AddNew sets btrAddNew and successful reads set btrEdit; Insert and Update do not look at it.
  ''' </summary>
  Public Property EditMode() As EditModes
    Get
      Return mvarEditMode
    End Get
    Set(ByVal Value As EditModes)
      mvarEditMode = Value
    End Set
  End Property
  Public Property BOF() As Boolean
    Get
      Return mvarBOF
    End Get
    Set(ByVal Value As Boolean)
      mvarBOF = Value
    End Set
  End Property

  Public Property EOF() As Boolean Implements PribeVio.IBtrvTable.EOF
    Get
      Return mvarEOF
    End Get
    Set(ByVal Value As Boolean)
      mvarEOF = Value
    End Set
  End Property


  ''' <summary>
  ''' Used by the next Open and by Close, so changing it while open makes Close send the new name.
  ''' </summary>
  Public Property FileName() As String Implements PribeVio.IBtrvTable.FileName
    Get
      Return mvarFileName
    End Get
    Set(ByVal Value As String)
      mvarFileName = Value
    End Set
  End Property

  ''' <summary>
  ''' Field name by position in TableDef.Fields.
  ''' </summary>
  Public ReadOnly Property FieldName(ByVal Index As Integer) As String Implements IBtrvTable.Item
    Get
      Return TableDef.Fields(Index).Name
    End Get
  End Property

  ''' <summary>
  ''' These accessors hand back the definition's type, size and engine type by position or by name
  ''' without touching Row or Buffer.
  ''' </summary>
  Public ReadOnly Property FieldType(ByVal Index As Integer) As Type Implements PribeVio.IBtrvTable.FieldType
    Get
      Return TableDef.Fields(Index).Type
    End Get
  End Property

  Public ReadOnly Property FieldType(ByVal FieldName As String) As Type Implements PribeVio.IBtrvTable.FieldType
    Get
      Return TableDef.Fields(FieldName).Type
    End Get
  End Property

  Public ReadOnly Property FieldSize(ByVal Index As Integer) As Integer Implements PribeVio.IBtrvTable.FieldSize
    Get
      Return TableDef.Fields(Index).Size
    End Get
  End Property

  Public ReadOnly Property FieldSize(ByVal FieldName As String) As Integer Implements PribeVio.IBtrvTable.FieldSize
    Get
      Return TableDef.Fields(FieldName).Size
    End Get
  End Property

  Public ReadOnly Property FieldBtrieveType(ByVal Index As Integer) As TBtrieveFieldType Implements PribeVio.IBtrvTable.FieldBtrieveType
    Get
      Return TableDef.Fields(Index).BtrieveType
    End Get
  End Property

  Public ReadOnly Property FieldBtrieveType(ByVal FieldName As String) As TBtrieveFieldType Implements PribeVio.IBtrvTable.FieldBtrieveType
    Get
      Return TableDef.Fields(FieldName).BtrieveType
    End Get
  End Property

  ''' <summary>
  ''' -1 for an unknown name, which FieldValue treats as no such field.
  ''' </summary>
  Public ReadOnly Property FieldIndex(ByVal Name As String) As Integer Implements PribeVio.IBtrvTable.FieldIndex
    Get
      Return TableDef.Fields.GetIndex(Name)
    End Get
  End Property
  Public ReadOnly Property IsField(ByVal FieldName As String) As Boolean Implements PribeVio.IBtrvTable.IsField
    Get
      Return TableDef.IsField(FieldName)
    End Get
  End Property

  ''' <summary>
  ''' Joins the given names up to the first empty one and compares them with each index's joined
  ''' field names. An exact match returns at once; otherwise the last index whose joined names start
  ''' with the search string is returned, else -1. Example: with a single index (Codigo, Data),
  ''' "Codigo" returns its key number as a partial match and "Data" returns -1. Names are joined
  ''' without a separator, so ("AB", "C") also matches an index on ("A", "BC").
  ''' </summary>
  Public ReadOnly Property KeyNumber(ByVal ParamArray FieldName() As Object) As Integer Implements PribeVio.IBtrvTable.KeyNumber
    Get
      Dim I, j As Integer
      Dim Index As BtrieveIndex

      Dim Num As Integer = -1
      Dim SearchString As String = ""
      Dim KeyString As String
      Dim Parcial As Integer = -1

      For j = 0 To FieldName.Length - 1
        If FieldName(j) <> "" Then
          SearchString += FieldName(j)
        Else
          Exit For
        End If
      Next

      For I = 0 To TableDef.Indexes.Count - 1
        Index = CType(TableDef.Indexes(I), BtrieveIndex)
        KeyString = ""
        For j = 0 To Index.Fields.Length - 1
          If Index.Fields(j) = "" Then
            Exit For
          Else
            KeyString += Index.Fields(j)
          End If
        Next

        If SearchString = KeyString Then
          Return Index.KeyNumber
        End If

        If KeyString.Length > SearchString.Length Then
          'testar parcial
          If SearchString = KeyString.Substring(0, SearchString.Length) Then
            Parcial = Index.KeyNumber
          End If
        End If

      Next
      If Parcial <> -1 Then
        Return Parcial
      Else
        Return -1
      End If
    End Get
  End Property

  ''' <summary>
  ''' True when KeyNumber finds an exact or a leading-part match.
  ''' </summary>
  Public ReadOnly Property IsKey(ByVal ParamArray FieldName() As String) As Boolean Implements PribeVio.IBtrvTable.IsKey
    Get
      Return KeyNumber(FieldName) <> -1
    End Get
  End Property

  ''' <summary>
  ''' The definition's own list, so adding to it changes the table's indexes.
  ''' </summary>
  Public ReadOnly Property Indexes() As ArrayList
    Get
      Return TableDef.Indexes
    End Get
  End Property

  ''' <summary>
  ''' The setter only changes the flag; it opens or closes nothing.
  ''' </summary>
  Public Property IsOpen() As Boolean Implements PribeVio.IBtrvTable.IsOpen
    Get
      Return mvarIsOpen
    End Get
    Set(ByVal Value As Boolean)
      mvarIsOpen = Value
    End Set
  End Property

  Public ReadOnly Property IsVariableLength() As Boolean
    Get
      Return mvarIsVariableLength
    End Get
  End Property


  ''' <summary>
  ''' Holds the last engine status, -1 after an encoding failure, or 9 when a record fell outside
  ''' the range.
  ''' </summary>
  Public Property LastError() As Integer Implements PribeVio.IBtrvTable.LastError
    Get
      Return mvarLastError
    End Get
    Set(ByVal Value As Integer)
      mvarLastError = Value
    End Set
  End Property

  ''' <summary>
  ''' Read by Open when no mode is passed and by Close as its key-number argument.
  ''' </summary>
  Public Property OpenMode() As eOpenMode
    Get
      Return mvarOpenMode
    End Get
    Set(ByVal Value As eOpenMode)
      mvarOpenMode = Value
    End Set
  End Property

  ''' <summary>
  ''' The getter asks the engine for the current record's 4-byte position and returns 0 when that
  ''' fails, changing LastError either way. The setter copies the position into the first 4 bytes of
  ''' Buffer, where the direct read takes it, reads that record on the current index, applies the
  ''' range check and decodes Row.
  ''' </summary>
  Public Property Position() As Integer
    Get
      Dim BuffLen, bookmark As Integer
      BuffLen = Len(bookmark)
      mvarLastError = BtrCall(B_GET_POSITION, PBlock, bookmark, BuffLen, KeyBuffer, 255, 0)
      If mvarLastError = 0 Then
        Return bookmark
      Else
        Return 0
      End If

    End Get
    Set(ByVal Value As Integer)
      Dim BuffLen, bookmark As Integer
      bookmark = Value
      CopyMemByteArray(Buffer(0), bookmark, 4)
      BuffLen = Len(BuffLen)

      mvarRecordSize = BufferLength
      mvarLastError = BtrCall(B_GET_DIRECT, PBlock, Buffer, mvarRecordSize, KeyBuffer, 255, mvarIndexNumber)
      If mvarLastError = 0 Then
        'Verifica o range
        If Not CheckRange() Then
          mvarLastError = cBtrieveErroChaveNaoEncontrada
        End If
        If mvarLastError = 0 Then
          'Le os valores
          RetrieveValues()
          mvarEditMode = EditModes.btrEdit
          mvarEOF = False
        End If
      End If
    End Set
  End Property

  ''' <summary>
  ''' mvarIndexNumber is the engine key number sent with reads; mvarIndexPosition is that index's
  ''' place in the Indexes list, which Seek uses to find the key fields. Example: indexes with key
  ''' numbers 0 and 2 give position 1 for IndexNumber = 2. An unmatched number leaves position 0.
  ''' </summary>
  Public Property IndexNumber() As Short Implements PribeVio.IBtrvTable.IndexNumber
    Get
      Return mvarIndexNumber
    End Get
    Set(ByVal Value As Short)
      mvarIndexNumber = Value
      mvarIndexPosition = 0
      For i As Integer = 0 To Me.Indexes.Count - 1
        If CType(Me.Indexes(i), BtrieveIndex).KeyNumber = Value Then
          mvarIndexPosition = i
          Exit For
        End If
      Next i
    End Set
  End Property

  Public Property KeyField() As String
    Get
      Return mvarKeyField
    End Get
    Set(ByVal Value As String)
      mvarKeyField = Value
    End Set
  End Property

  ''' <summary>
  ''' The name is upper-cased as the definition key while Caption keeps it as given. Fields added
  ''' after Init are missing from ListaCampos, so ExportToObject and ImportFromObject with name
  ''' lists skip them.
  ''' </summary>
  Public Sub AddField(ByVal FieldName As String, ByVal FieldType As System.Type, ByVal FieldOffSet As Integer, ByVal FieldSize As Integer)
    Dim NewField As New BtrieveField
    NewField.Name = FieldName.ToUpper
    NewField.Size = FieldSize
    NewField.Caption = FieldName
    NewField.OffSet = FieldOffSet
    NewField.Type = FieldType
    TableDef.Fields.Add(NewField.Name, NewField)
  End Sub
  ''' <summary>
  ''' Adds the field with size 0.
  ''' </summary>
  Public Sub AddField(ByVal FieldName As String, ByVal FieldType As System.Type, ByVal FieldOffSet As Integer)
    AddField(FieldName, FieldType, FieldOffSet, 0)
  End Sub

  ''' <summary>
  ''' FieldNames must be listed in key order, since KeyNumber and CopyValuesToKeyBuffer follow that
  ''' order.
  ''' </summary>
  Public Sub AddIndex(ByVal IndexName As String, ByVal KeyNumber As Integer, ByVal ParamArray FieldNames() As String)
    TableDef.Indexes.Add(New BtrieveIndex(IndexName, FieldNames, KeyNumber))
  End Sub
  ''' <summary>
  ''' The key number is the current index count, so indexes added this way are numbered 0, 1, 2 in
  ''' order of addition.
  ''' </summary>
  Public Sub AddIndex(ByVal IndexName As String, ByVal ParamArray FieldNames() As String)
    AddIndex(IndexName, TableDef.Indexes.Count, FieldNames)
  End Sub
  ''' <summary>
  ''' Works only on Row: an unknown name reads as Nothing and its assignment is ignored. Changes
  ''' reach the file only through Insert or Update.
  ''' </summary>
  Public Property FieldValue(ByVal FieldName As String) As Object Implements PribeVio.IBtrvTable.FieldValue
    Get
      'Aqui o campo esta sendo obtido de sua linha no buffer de dados
      Dim Index As Integer = TableDef.Fields.GetIndex(FieldName)
      If Index <> -1 Then
        Return Row(Index)
      Else
        Return Nothing
      End If

    End Get
    Set(ByVal Value As Object)
      'Aqui o campo esta sendo atualizado no buffer
      Dim Index As Integer = TableDef.Fields.GetIndex(FieldName)
      If Index <> -1 Then
        Row(Index) = Value
      End If
    End Set
  End Property

  ''' <summary>
  ''' The getter returns Nothing outside Row's bounds, while the setter indexes Row directly and
  ''' throws IndexOutOfRangeException for such an index.
  ''' </summary>
  Public Property FieldValue(ByVal FieldIndex As Integer) As Object Implements PribeVio.IBtrvTable.FieldValue
    Get
      'Aqui o campo esta sendo obtido de sua linha no buffer de dados
      If FieldIndex >= 0 AndAlso FieldIndex < Me.Row.Length Then
        Return Row(FieldIndex)
      Else
        Return Nothing
      End If

    End Get
    Set(ByVal Value As Object)
      Row(FieldIndex) = Value
    End Set
  End Property

  Public Property FieldValueByIndex(ByVal FieldIndex As Integer) As Object
    Get
      'Aqui o campo esta sendo obtido de sua linha no buffer de dados
      If FieldIndex >= 0 AndAlso FieldIndex < Me.Row.Length Then
        Return Row(FieldIndex)
      Else
        Return Nothing
      End If

    End Get
    Set(ByVal Value As Object)
      'Aqui o campo esta sendo atualizado no buffer de dados
      Row(FieldIndex) = Value
    End Set
  End Property

  Public ReadOnly Property FieldCount() As Integer Implements PribeVio.IBtrvTable.FieldCount
    Get
      Return TableDef.Fields.Count
    End Get
  End Property

  ''' <summary>
  ''' Creates an empty definition on first access, so it is not Nothing.
  ''' </summary>
  Public Property TableDef() As BtrvTableDef
    Get
      If mvarTableDef Is Nothing Then
        mvarTableDef = New BtrvTableDef
      End If
      Return mvarTableDef
    End Get
    Set(ByVal Value As BtrvTableDef)
      mvarTableDef = Value
    End Set
  End Property

  ''' <summary>
  ''' Last length passed to or returned by the engine, cast to Short.
  ''' </summary>
  Public Property RecordSize() As Short
    Get
      Return CType(mvarRecordSize, Short)
    End Get
    Set(ByVal Value As Short)
      mvarRecordSize = Value
    End Set
  End Property

  Public ReadOnly Property RecordSizeFixed() As Short
    Get
      Return CType(mvarRecordSizeFixed, Short)
    End Get
  End Property

  ''' <summary>
  ''' Count read by stat at Open; Insert and Delete do not update it.
  ''' </summary>
  Public ReadOnly Property NumberOfRecords() As Integer
    Get
      Return CInt(mvarNumberOfRecords)
    End Get
  End Property

  ''' <summary>
  ''' Decodes one field from Buffer at its offset by engine type, working through the shared Field
  ''' and OffSet fields. Numbers are copied as raw bytes in machine order.
  ''' </summary>
  Private Function GetBtrieveFieldValue(ByVal FieldIndex As Integer) As Object
    'Aqui um valor esta sendo obtido do buffer
    Field = TableDef.Fields(FieldIndex)
    OffSet = Field.OffSet
    Select Case Field.BtrieveType
      Case TBtrieveFieldType.TInt32
        CopyMemByteArray(VInt32, Buffer(OffSet), 4)
        Return VInt32

      Case TBtrieveFieldType.TInt16
        CopyMemByteArray(VInt16, Buffer(OffSet), 2)
        Return VInt16

      Case TBtrieveFieldType.TByte
        Return Buffer(OffSet)

      Case TBtrieveFieldType.TString, TBtrieveFieldType.TNote
        ' For the last field of a variable-length file, the text is whatever was read past the
        ' fixed part. Example: a fixed size of 200 and a returned length of 230 give a 30-byte
        ' note, trimmed of trailing spaces.
        ' Text is read one byte a character (Latin-1), as SetBtrieveFieldValue writes it; the
        ' system's default encoding (UTF-8 under Mono) would garble accented letters.
        If mvarIsVariableLength AndAlso FieldIndex = FieldCount - 1 Then
          'leitura de campo de tamano variavel deve considerar o tamanho anterior e por diferenca determina o tamanho deste campo
          Return System.Text.Encoding.GetEncoding(28591).GetString(Buffer, OffSet, mvarRecordSize - mvarRecordSizeFixed).TrimEnd()
        Else
          Return System.Text.Encoding.GetEncoding(28591).GetString(Buffer, OffSet, Field.Size).TrimEnd()
        End If
      ' The 8 stored characters are yyyymmdd and are reordered to dd/mm/yyyy. Example: "20231225"
      ' becomes "25/12/2023", which Date.TryParse reads using the current culture. A field size
      ' other than 8, underscores or blanks give Date.MinValue or "".
      Case TBtrieveFieldType.TReverseDate
        'dd/mm/yyyy
        'yyyymmdd
        Dim Aux As String = System.Text.Encoding.GetEncoding(28591).GetString(Buffer, OffSet, Field.Size)
        If Aux.Length <> 8 OrElse Aux = "________" OrElse Aux.Trim = "" Then
          If DatesAsDateType Then
            Return Date.MinValue
          Else
            Return ""
          End If
        End If
        StrAux = New StringBuilder()
        StrAux.Append(Aux, 6, 2)
        StrAux.Append("/")
        StrAux.Append(Aux, 4, 2)
        StrAux.Append("/")
        StrAux.Append(Aux, 0, 4)
        If DatesAsDateType Then
          Dim adata As Date
          If Date.TryParse(StrAux.ToString(), adata) Then
            Return adata
          Else
            Return Date.MinValue
          End If
        Else
          Return StrAux.ToString
        End If

      Case TBtrieveFieldType.TBtrieveDate
        ' Day byte, month byte, then a little-endian year. Example: bytes 25, 12, 231, 7 give
        ' "25/12/2023", since 231 + 7 * 256 = 2023.
        Return Buffer(OffSet).ToString("00") + "/" + Buffer(OffSet + 1).ToString("00") + "/" + CType(Buffer(OffSet + 2) + Buffer(OffSet + 3) * 256, Short).ToString()
      Case TBtrieveFieldType.TBtrieveTime
        ' Byte 3 is hours, byte 2 minutes and byte 1 seconds; byte 0 is not read. Example: bytes
        ' 0, 5, 30, 14 give "14:30:05".
        Return Buffer(OffSet + 3).ToString("00") + ":" + Buffer(OffSet + 2).ToString("00") + ":" + Buffer(OffSet + 1).ToString("00")

      Case TBtrieveFieldType.TSingle
        CopyMemByteArray(VSingle, Buffer(OffSet), 4)
        Return VSingle
      Case TBtrieveFieldType.TDouble
        CopyMemByteArray(VDouble, Buffer(OffSet), 8)
        Return VDouble
      ' A day count where 2 means 1 Jan 1900 and 3 means 2 Jan 1900, returned as text in the
      ' current culture's short date format.
      Case TBtrieveFieldType.TDoubleDate
        CopyMemByteArray(VDouble, Buffer(OffSet), 8)
        Dim ano2 As New Date(1900, 1, 1)
        ano2 = ano2.AddDays(VDouble - 2)
        Return ano2.ToShortDateString()
      Case Else
        Return Nothing
    End Select
  End Function

  ''' <summary>
  ''' Replaces every range with one inclusive range on KeyField when it is a full or leading index
  ''' field, otherwise removes all ranges. The bounds are stored as given, without the reverse-date
  ''' conversion that SetMinRange applies.
  ''' </summary>
  Public Sub SetRange(ByVal KeyField As String, ByVal VMin As Object, ByVal VMax As Object) Implements PribeVio.IBtrvTable.SetRange
    RangeField.Clear()
    RangeMin = False
    RangeMax = False
    If IsKey(KeyField) Then
      RangeMin = True
      RangeMax = True
      RangeField.Add(New TRange With {.FieldIndex = TableDef.Fields.GetIndex(KeyField), .FieldName = KeyField, .MinValue = VMin, .MaxValue = VMax, .MaxInclusive = True, .MinInclusive = True})
    End If
  End Sub

  ''' <summary>
  ''' An existing entry for the field gets its lower bound replaced. A new field is accepted only if
  ''' the fields already in range plus this one form a full or leading index key in that order;
  ''' otherwise nothing changes and RangeMin keeps its value. Example: with a range on Codigo,
  ''' adding Data needs an index beginning with Codigo, Data.
  ''' </summary>
  Public Sub SetMinRange(ByVal KeyField As String, ByVal VMin As Object, Optional ByVal Inclusive As Boolean = True) Implements PribeVio.IBtrvTable.SetMinRange
    Dim Achou As Boolean
    Dim Indice As Integer
    Dim EhChave As Boolean
    Dim VetCampos() As String
    Dim Tipo As TBtrieveFieldType = TableDef.GetField(KeyField).BtrieveType

    Achou = False
    For Indice = 0 To RangeField.Count - 1
      If KeyField.ToUpper = RangeField(Indice).FieldName.ToUpper Then
        Achou = True
        Exit For
      End If
    Next
    If Not Achou Then
      If RangeField.Count = 0 Then
        EhChave = IsKey(KeyField)
      Else
        ReDim VetCampos(RangeField.Count)
        For Indice = 0 To RangeField.Count - 1
          VetCampos(Indice) = RangeField(Indice).FieldName
        Next
        VetCampos(RangeField.Count) = KeyField
        EhChave = IsKey(VetCampos)
      End If
    Else
      EhChave = True
    End If
    If EhChave Then
      RangeMin = True
      If Not Achou Then
        Dim NovaFaixa As New TRange
        NovaFaixa.FieldIndex = TableDef.GetFieldIndex(KeyField)
        NovaFaixa.FieldName = KeyField
        NovaFaixa.MinValue = ConverteValorBtrieve(VMin, Tipo)
        NovaFaixa.MaxInclusive = True
        NovaFaixa.MinInclusive = Inclusive
        NovaFaixa.FieldType = TableDef.GetField(KeyField).BtrieveType
        RangeField.Add(NovaFaixa)
      Else
        RangeField(Indice).MinValue = ConverteValorBtrieve(VMin, Tipo)
        RangeField(Indice).MinInclusive = Inclusive
      End If
    End If
  End Sub

  ''' <summary>
  ''' Mirror of SetMinRange for the upper bound, with the same key test for new fields.
  ''' </summary>
  Public Sub SetMaxRange(ByVal KeyField As String, ByVal VMax As Object, Optional ByVal Inclusive As Boolean = True) Implements PribeVio.IBtrvTable.SetMaxRange
    Dim Achou As Boolean
    Dim Indice As Integer
    Dim EhChave As Boolean
    Dim VetCampos() As String
    Dim Tipo As TBtrieveFieldType = TableDef.GetField(KeyField).BtrieveType

    Achou = False
    For Indice = 0 To RangeField.Count - 1
      If KeyField.ToUpper = RangeField(Indice).FieldName.ToUpper Then
        Achou = True
        Exit For
      End If
    Next
    If Not Achou Then
      If RangeField.Count = 0 Then
        EhChave = IsKey(KeyField)
      Else
        ReDim VetCampos(RangeField.Count)
        For Indice = 0 To RangeField.Count - 1
          VetCampos(Indice) = RangeField(Indice).FieldName
        Next
        VetCampos(RangeField.Count) = KeyField
        EhChave = IsKey(VetCampos)
      End If
    Else
      EhChave = True
    End If
    If EhChave Then
      RangeMax = True
      If Not Achou Then
        Dim NovaFaixa As New TRange
        NovaFaixa.FieldIndex = TableDef.GetFieldIndex(KeyField)
        NovaFaixa.FieldName = KeyField
        NovaFaixa.MaxValue = ConverteValorBtrieve(VMax, Tipo)
        NovaFaixa.MaxInclusive = Inclusive
        NovaFaixa.MinInclusive = True
        NovaFaixa.FieldType = TableDef.GetField(KeyField).BtrieveType
        RangeField.Add(NovaFaixa)
      Else
        RangeField(Indice).MaxValue = ConverteValorBtrieve(VMax, Tipo)
        RangeField(Indice).MaxInclusive = Inclusive
      End If
    End If
  End Sub

  ''' <summary>
  ''' Puts reverse-date values in the form CheckRange compares: a Date when DatesAsDateType is True
  ''' (Date.MinValue if unparsable), otherwise yyyymmdd text. Every other type comes back unchanged.
  ''' </summary>
  Private Function ConverteValorBtrieve(ByVal Valor As Object, ByVal Tipo As TBtrieveFieldType) As Object
    If Tipo = TBtrieveFieldType.TReverseDate Then
      If DatesAsDateType Then
        If TypeOf Valor Is Date Then
          Return Valor
        Else
          Dim DataAux As Date
          If Date.TryParse(CStr(Valor), DataAux) Then
            Return Date.Parse(CStr(Valor))
          Else
            Return Date.MinValue
          End If
        End If
      Else
        ' Reorders "dd/mm/yyyy" to "yyyymmdd" so that text comparison follows date order. Example:
        ' "25/12/2023" becomes "20231225". Empty text stays empty; any other value must be at
        ' least 10 characters long.
        If CStr(Valor) = "" Then
          Return ""
        End If
        Return Valor.ToString.Substring(6, 4) + Valor.ToString.Substring(3, 2) + Valor.ToString.Substring(0, 2)
      End If
    Else
      Return Valor
    End If
  End Function

  ''' <summary>
  ''' Sets RangeMin without checking that the fields form a key. Names are stored upper-cased and
  ''' matched against stored names as they are; empty names are skipped but still use up their
  ''' value, so values line up with names by position.
  ''' </summary>
  Public Sub SetMinRangeCompositeKey(ByVal VetField() As String, ByVal VetValues() As Object, ByVal Inclusive As Boolean) Implements PribeVio.IBtrvTable.SetMinRangeCompositeKey
    RangeMin = True
    Dim Achou As Boolean
    Dim Indice As Integer
    For j As Integer = 0 To VetField.Length - 1
      Achou = False
      If VetField(j) <> "" Then
        For Indice = 0 To RangeField.Count - 1
          If VetField(j).ToUpper = RangeField(Indice).FieldName Then
            Achou = True
            Exit For
          End If
        Next
        If Not Achou Then
          Dim Tipo As TBtrieveFieldType = TableDef.GetField(VetField(j)).BtrieveType
          RangeField.Add(New TRange With {.FieldIndex = TableDef.Fields.GetIndex(VetField(j)), .FieldName = VetField(j).ToUpper, .MinValue = ConverteValorBtrieve(VetValues(j), Tipo), .MinInclusive = Inclusive, .FieldType = Tipo})
        Else
          RangeField(Indice).MinValue = ConverteValorBtrieve(VetValues(j), RangeField(Indice).FieldType)
          RangeField(Indice).MinInclusive = Inclusive
        End If
      End If
    Next
  End Sub

  ''' <summary>
  ''' Example: ("Codigo,Data", True, 7, "01/01/2023") pairs Codigo with 7 and Data with the date.
  ''' </summary>
  Public Sub SetMinRangeCompositeKey(ByVal Fields As String, ByVal Inclusive As Boolean, ByVal ParamArray Values() As Object) Implements PribeVio.IBtrvTable.SetMinRangeCompositeKey
    Dim VetCampos() As String = Fields.Split(","c)
    SetMinRangeCompositeKey(VetCampos, Values, Inclusive)
  End Sub

  ''' <summary>
  ''' Mirror of the lower-bound version: sets RangeMax and stores upper bounds with the same name
  ''' matching and value alignment.
  ''' </summary>
  Public Sub SetMaxRangeCompositeKey(ByVal VetFields() As String, ByVal VetValues() As Object, ByVal Inclusive As Boolean) Implements PribeVio.IBtrvTable.SetMaxRangeCompositeKey
    RangeMax = True
    Dim Achou As Boolean
    Dim Indice As Integer
    For j As Integer = 0 To VetFields.Length - 1
      Achou = False
      If VetFields(j) <> "" Then
        For Indice = 0 To RangeField.Count - 1
          If VetFields(j).ToUpper = RangeField(Indice).FieldName Then
            Achou = True
            Exit For
          End If
        Next
        If Not Achou Then
          Dim Tipo As TBtrieveFieldType = TableDef.GetField(VetFields(j)).BtrieveType
          RangeField.Add(New TRange With {.FieldIndex = TableDef.Fields.GetIndex(VetFields(j)), .FieldName = VetFields(j).ToUpper, .MaxValue = ConverteValorBtrieve(VetValues(j), Tipo), .MaxInclusive = Inclusive, .FieldType = Tipo})
        Else
          RangeField(Indice).MaxValue = ConverteValorBtrieve(VetValues(j), RangeField(Indice).FieldType)
          RangeField(Indice).MaxInclusive = Inclusive
        End If
      End If
    Next
  End Sub

  Public Sub SetMaxRangeCompositeKey(ByVal Fields As String, ByVal Inclusive As Boolean, ByVal ParamArray Values() As Object) Implements PribeVio.IBtrvTable.SetMaxRangeCompositeKey
    Dim VetCampos() As String = Fields.Split(","c)
    SetMaxRangeCompositeKey(VetCampos, Values, Inclusive)
  End Sub

  Public Sub SetRangeOn() Implements PribeVio.IBtrvTable.SetRangeOn
  End Sub

  ''' <summary>
  ''' Clears both flags and every bound, so navigation walks the whole index again.
  ''' </summary>
  Public Sub SetRangeOff() Implements PribeVio.IBtrvTable.SetRangeOff
    RangeMin = False
    RangeMax = False
    RangeField.Clear()
  End Sub

  ''' <summary>
  ''' Encodes the field's Row value into Buffer at its offset, padding text fields with spaces.
  ''' </summary>
  Private Sub SetBtrieveFieldValue(ByVal FieldIndex As Integer, ByVal Value As Object)
    Dim Campo As BtrieveField = TableDef.Fields(FieldIndex)
    CopyFieldToBuffer(Buffer, Row(FieldIndex), Campo.OffSet, Campo.Size, Campo.BtrieveType, True)
  End Sub

  ''' <summary>
  ''' Writes one value in the field's stored form at Offset. Conversion failures such as CInt on
  ''' non-numeric text throw, which UpdateValues catches. FillEmptySpace pads text for the data
  ''' buffer; the key buffer skips it because CopyValuesToKeyBuffer has already pre-filled it.
  ''' </summary>
  Private Sub CopyFieldToBuffer(ByRef Buf() As Byte, ByVal Value As Object, ByVal Offset As Integer, ByVal FieldSize As Integer, ByVal FieldType As TBtrieveFieldType, Optional ByVal FillEmptySpace As Boolean = True)
    Select Case FieldType
      Case TBtrieveFieldType.TInt32
        VInt32 = CInt(Value)
        CopyMemByteArray(Buf(Offset), VInt32, 4)
      Case TBtrieveFieldType.TInt16
        VInt16 = CShort(Value)
        CopyMemByteArray(Buf(Offset), VInt16, 2)
      Case TBtrieveFieldType.TByte
        Buf(Offset) = CByte(Value)
      Case TBtrieveFieldType.TString, TBtrieveFieldType.TNote
        If Value Is Nothing Then
          Value = ""
        End If
        ' Each character becomes one byte; Convert.ToByte throws for a character code above 255,
        ' and that character is stored as a space. Example: "ABC" in a 10-byte field gives ABC
        ' plus 7 spaces.
        Dim Caracteres() As Char = Value.ToString.ToCharArray
        For i = 0 To Caracteres.Length - 1
          Try
            Buf(i + Offset) = Convert.ToByte(Caracteres(i))
          Catch ex As Exception
            Buf(i + Offset) = 32
          End Try
        Next
        If FillEmptySpace Then
          For i = Offset + Caracteres.Length To Offset + FieldSize - 1
            Buf(i) = 32
          Next
        End If
      Case TBtrieveFieldType.TReverseDate
        If Value Is Nothing Then
          Value = ""
        End If
        ' Dates become "dd/MM/yyyy" with the invariant culture, and Date.MinValue becomes blank,
        ' so stored reverse dates never carry culture separators.
        If TypeOf Value Is Date Then
          If CDate(Value) = Date.MinValue Then
            Value = ""
          Else
            Value = CDate(Value).ToString("dd/MM/yyyy", Globalization.CultureInfo.InvariantCulture)
          End If
        End If
        ' Characters 6 to 9, 3 to 4 and 0 to 1 are written as yyyymmdd. Example: "25/12/2023"
        ' stores "20231225". Shorter or empty text stores 8 spaces.
        If Value.ToString <> "" AndAlso Value.ToString.Length >= 10 Then
          Dim Digitos() As Char = Value.ToString.ToCharArray
          Buf(Offset) = Convert.ToByte(Digitos(6))
          Buf(Offset + 1) = Convert.ToByte(Digitos(7))
          Buf(Offset + 2) = Convert.ToByte(Digitos(8))
          Buf(Offset + 3) = Convert.ToByte(Digitos(9))
          Buf(Offset + 4) = Convert.ToByte(Digitos(3))
          Buf(Offset + 5) = Convert.ToByte(Digitos(4))
          Buf(Offset + 6) = Convert.ToByte(Digitos(0))
          Buf(Offset + 7) = Convert.ToByte(Digitos(1))
        Else
          For i = 0 To 7
            Buf(Offset + i) = 32
          Next
        End If
      ' Reverse of the decoding: "dd/mm/yyyy" becomes day, month, year low byte, year high byte;
      ' 2023 gives 231 then 7.
      Case TBtrieveFieldType.TBtrieveDate
        Dim StrData As String = Value.ToString
        Buf(Offset) = Convert.ToByte(StrData.Substring(0, 2))
        Buf(Offset + 1) = Convert.ToByte(StrData.Substring(3, 2))
        Dim Ano As Short = Convert.ToInt16(StrData.Substring(6, 4))
        Dim ByteAux As Byte = CByte(Ano \ 256)
        Buf(Offset + 3) = ByteAux
        ByteAux = CByte(Ano Mod 256)
        Buf(Offset + 2) = ByteAux
      ' "hh:mm:ss" becomes 0, seconds, minutes, hours, matching the byte order the decoding reads.
      Case TBtrieveFieldType.TBtrieveTime
        Dim StrHora As String = Value.ToString
        Buf(Offset) = 0
        Buf(Offset + 1) = Convert.ToByte(StrHora.Substring(6, 2))
        Buf(Offset + 2) = Convert.ToByte(StrHora.Substring(3, 2))
        Buf(Offset + 3) = Convert.ToByte(StrHora.Substring(0, 2))
      Case TBtrieveFieldType.TSingle
        VSingle = CSng(Value)
        CopyMemByteArray(Buf(Offset), VSingle, 4)
      Case TBtrieveFieldType.TDouble
        VDouble = CDbl(Value)
        CopyMemByteArray(Buf(Offset), VDouble, 8)
      ' Day count from 1 Jan 1900 plus 2, matching the decoding. Example: 2 Jan 1900 gives 1 + 2 =
      ' 3. Empty, "__/__/____" or unparsable text gives 0.
      Case TBtrieveFieldType.TDoubleDate
        If Value = "" Or Value = "__/__/____" Then
          VDouble = 0
        ElseIf Date.TryParse(CStr(Value), VDate) Then
          VDouble = VDate.Subtract(New Date(1900, 1, 1)).Days + 2
        Else
          VDouble = 0
        End If
        CopyMemByteArray(Buf(Offset), VDouble, 8)
    End Select
  End Sub

  ''' <summary>
  ''' Overwrites every Row value from Buffer, so unsaved changes in Row are lost on each successful
  ''' read.
  ''' </summary>
  Private Sub RetrieveValues()
    For I As Integer = 0 To TableDef.Fields.Count - 1
      Row(I) = GetBtrieveFieldValue(I)
    Next
    mvarDataChanged = False
  End Sub

  ''' <summary>
  ''' Stops at the first field that cannot be encoded; fields before it are already written to
  ''' Buffer. The early exit returns False, with LastError set to -1 and LastErrorDescription naming
  ''' the value and field.
  ''' </summary>
  Private Function UpdateValues() As Boolean
    Dim Sucesso As Boolean = True
    For I As Integer = 0 To TableDef.Fields.Count - 1
      Try
        SetBtrieveFieldValue(I, Row(I))
      Catch ex As Exception
        Sucesso = False
        mvarLastError = -1
        LastErrorDescription = "ERRO ao atualizar/inserir o valor '" + Convert.ToString(Row(I)) + "' no campo '" + FieldName(I) + "'. Verifique se o valor está correto para o tipo"
        Exit Function
      End Try
    Next
    Return Sucesso
  End Function

  ''' <summary>
  ''' Every range entry must pass. The lower bound is compared only when RangeMin is set and the
  ''' upper only when RangeMax is set; the record value is first converted like the bounds, and the
  ''' comparisons are late-bound Object comparisons. With no entries it returns True. Example:
  ''' Codigo 10 to 20 inclusive rejects a record with 21.
  ''' </summary>
  Private Function CheckRange() As Boolean
    Dim Valor As Object
    Dim Resultado As Boolean = True
    Dim Faixa As TRange
    For I As Integer = 0 To RangeField.Count - 1
      Faixa = RangeField(I)
      Valor = GetBtrieveFieldValue(Faixa.FieldIndex)
      Valor = ConverteValorBtrieve(Valor, Faixa.FieldType)
      If RangeMin Then
        If Faixa.MinInclusive Then
          Resultado = Valor >= Faixa.MinValue
        Else
          Resultado = Valor > Faixa.MinValue
        End If
      End If
      If Resultado AndAlso RangeMax Then
        If Faixa.FieldType = TBtrieveFieldType.TString Then
          If Faixa.MaxInclusive Then
            Resultado = Valor <= Faixa.MaxValue
          Else
            Resultado = Valor < Faixa.MaxValue
          End If
        ElseIf Faixa.MaxInclusive Then
          Resultado = Valor <= Faixa.MaxValue
        Else
          Resultado = Valor < Faixa.MaxValue
        End If
      End If
      If Not Resultado Then
        Exit For
      End If
    Next
    Return Resultado
  End Function

  ''' <summary>
  ''' First pass pre-fills the whole key of the current index, spaces for string and reverse-date
  ''' fields and zeros for the rest, and sums the sizes. Second pass writes the given values in
  ''' index field order. Example: index (Codigo Int32, Nome String 10) with the single value 7 gives
  ''' 7 in bytes 0 to 3, spaces in 4 to 13, and returns 14.
  ''' </summary>
  Private Function CopyValuesToKeyBuffer(ByVal Values() As Object) As Integer
    Dim Campo As BtrieveField
    Dim PosBuffer As Integer = 0
    Dim I As Integer
    Dim TotalSizes As Integer
    For J As Integer = 0 To CType(TableDef.Indexes(mvarIndexPosition), BtrieveIndex).Fields.Length - 1
      Campo = TableDef.Fields(CType(Indexes(mvarIndexPosition), BtrieveIndex).Fields(J))
      For I = PosBuffer To PosBuffer + Campo.Size - 1
        If Campo.BtrieveType = TBtrieveFieldType.TString OrElse Campo.BtrieveType = TBtrieveFieldType.TReverseDate Then
          KeyBuffer(I) = 32
        Else
          KeyBuffer(I) = 0
        End If
      Next
      PosBuffer += Campo.Size
    Next
    TotalSizes = PosBuffer
    PosBuffer = 0
    For J As Integer = 0 To Values.Length - 1
      Campo = TableDef.Fields(CType(Indexes(mvarIndexPosition), BtrieveIndex).Fields(J))
      CopyFieldToBuffer(KeyBuffer, Values(J), PosBuffer, Campo.Size, Campo.BtrieveType, False)
      PosBuffer += Campo.Size
    Next
    Return TotalSizes
  End Function

  ''' <summary>
  ''' These read straight from Buffer without touching Row, so they show the last engine read or the
  ''' last encode.
  ''' </summary>
  Public Function GetString(ByVal FieldIndex As Integer) As String
    Return System.Text.Encoding.GetEncoding(28591).GetString(Buffer, TableDef.Fields(FieldIndex).OffSet, TableDef.Fields(FieldIndex).Size).TrimEnd()
  End Function

  ''' <summary>
  ''' BitConverter uses machine byte order, the same order the memory copies write.
  ''' </summary>
  Public Function GetInt16(ByVal FieldIndex As Integer) As Short
    Dim Pos As Integer = TableDef.Fields(FieldIndex).OffSet
    Return BitConverter.ToInt16(Buffer, Pos)
  End Function

  Public Function GetInt32(ByVal FieldIndex As Integer) As Integer
    Dim Pos As Integer = TableDef.Fields(FieldIndex).OffSet
    Return BitConverter.ToInt32(Buffer, Pos)
  End Function

  ''' <summary>
  ''' Only closes the file; the close status is not returned.
  ''' </summary>
  Public Sub Dispose() Implements System.IDisposable.Dispose, PribeVio.IBtrvTable.Dispose
    Close()
  End Sub

  Private Sub SetKeyBuffer(ByVal Value As Object)

  End Sub
  ''' <summary>
  ''' Sets properties on Obj named like the fields, by late binding; On Error Resume Next skips any
  ''' property that is missing or rejects its value. Without a list every field is decoded from
  ''' Buffer again; with a list only the names known to ListaCampos (looked up upper-cased) are
  ''' decoded and set.
  ''' </summary>
  Public Sub ExportToObject(ByVal Obj As Object, Optional ByVal ArrayFieldsToFetch() As String = Nothing)
    On Error Resume Next
    Dim I As Integer
    Dim Aux As Integer
    If ArrayFieldsToFetch Is Nothing Then
      RetrieveValues()
      For I = 0 To TableDef.Fields.Count - 1
        CallByName(Obj, TableDef.Fields(I).Name, CallType.Let, Row(I))
      Next
    Else
      For I = 0 To UBound(ArrayFieldsToFetch)
        If ListaCampos.ContainsKey(UCase(ArrayFieldsToFetch(I))) Then
          Aux = ListaCampos(UCase(ArrayFieldsToFetch(I)))
          Row(Aux) = GetBtrieveFieldValue(Aux)
          CallByName(Obj, ArrayFieldsToFetch(I), CallType.Let, Row(Aux))
        End If
      Next I
    End If
  End Sub
  ''' <summary>
  ''' Fills Row from same-named properties of Obj; a failing property read leaves its Row value as
  ''' it was. Nothing reaches the file until Insert or Update.
  ''' </summary>
  Public Sub ImportFromObject(ByVal Obj As Object, Optional ByVal ArrayFieldsToFetch As Object = Nothing)
    On Error Resume Next
    Dim I As Integer
    Dim Aux As Integer
    If ArrayFieldsToFetch Is Nothing Then
      For I = 0 To TableDef.Fields.Count - 1
        Row(I) = CallByName(Obj, TableDef.Fields(I).Name, CallType.Get)
      Next
    Else
      For I = 0 To UBound(ArrayFieldsToFetch)
        If ListaCampos.ContainsKey(UCase(ArrayFieldsToFetch(I))) Then
          Aux = ListaCampos(UCase(ArrayFieldsToFetch(I)))
          Row(Aux) = CallByName(Obj, ArrayFieldsToFetch(I), CallType.Get)
        End If
      Next I

    End If
  End Sub
  ''' <summary>
  ''' If several fields carry the same flag, the last one wins. Chave gives the key number used for
  ''' that field's index.
  ''' </summary>
  Private Sub VerificaFlagsEspeciaisTabela()
    If Not Me.TableDef Is Nothing Then
      For i As Integer = 0 To TableDef.Fields.Count - 1
        If (TableDef.Fields(i).Flags And enumFlagsCampoTableDef.eTipoCampoIncrementoManual) <> 0 Then
          IndiceCampoChaveIncrementoManual = i
          ChaveIncrementoManual = TableDef.Fields(i).Chave
          TabelaPossuiCampoIncrementoManual = True
        End If
        If (TableDef.Fields(i).Flags And enumFlagsCampoTableDef.eTipoCampoChaveUnica) <> 0 Then
          UniqueFieldIndex = i
          UniqueFieldName = TableDef.Fields(i).Name
          UniqueKeyIndex = TableDef.Fields(i).Chave
        End If
      Next
    End If
  End Sub
  ''' <summary>
  ''' Only runs when the flagged field is 0. Example: the last record on that key has 41, so the new
  ''' record gets 42; an empty file (status 9 or 4) gives 1. Any other status leaves 0. MoveLast
  ''' honors active ranges, so a range limits which record counts as last. The previous index and
  ''' Row are restored afterwards.
  ''' </summary>
  Private Sub InsereValorCampoIncrementoManual()
    ' Cria uma copia do vetor Row, posiciona no ultimo registro pelo indice do campo
    ' de incremento manual, e se tiver registro usa o valor seguinte, senao
    ' seta a chave em 1.
    If Row(IndiceCampoChaveIncrementoManual) = 0 Then
      Dim OldRow() As Object = Me.Row.Clone
      Dim OldIndice As Short = Me.IndexNumber
      Dim RetornoMoveLast As Integer

      Me.IndexNumber = ChaveIncrementoManual
      RetornoMoveLast = MoveLast()
      If RetornoMoveLast = 0 Then
        OldRow(Me.IndiceCampoChaveIncrementoManual) = Me.Row(Me.IndiceCampoChaveIncrementoManual) + 1
      ElseIf RetornoMoveLast = cBtrieveErroChaveNaoEncontrada Or _
       RetornoMoveLast = cBtrieveErroFimArquivo Then
        OldRow(Me.IndiceCampoChaveIncrementoManual) = 1
      End If
      Me.IndexNumber = OldIndice
      Me.Row = OldRow.Clone
    End If
  End Sub
  ''' <summary>
  ''' Writes blank values for each field of the index at successive offsets: "" (spaces) for text,
  ''' reverse-date and note fields, 0 for the rest. On Error Resume Next skips any step that fails.
  ''' </summary>
  Private Sub ClearKeyBuffer(Optional ByVal Index As Integer = -1)
    On Error Resume Next
    Dim Campo As BtrieveField
    ' Limpa o KeyBuffer
    Dim OffSet As Long = 0
    Dim I As Integer
    If Index = -1 Then
      Index = Me.mvarIndexNumber

    End If
    If Index = -1 Then
      Exit Sub
    End If

    For I = 0 To Me.TableDef.Indexes(Index).FIELDS.Count - 1
      Campo = Me.TableDef.GetField(CStr(Me.TableDef.Indexes(Index).FIELDS(I)))
      If Not Campo Is Nothing Then
        Select Case Campo.BtrieveType
          Case TBtrieveFieldType.TString, TBtrieveFieldType.TReverseDate, TBtrieveFieldType.TNote
            Me.CopyFieldToBuffer(Me.KeyBuffer, "", CInt(OffSet), Campo.Size, Campo.BtrieveType, True)
          Case Else
            Me.CopyFieldToBuffer(Me.KeyBuffer, 0, CInt(OffSet), Campo.Size, Campo.BtrieveType, True)
        End Select
        OffSet += Campo.Size
      End If
    Next
  End Sub

#Region "Structures Info"
  ''' <summary>
  ''' Byte-packed layout for the engine's file statistics; the constructor's argument is an upper
  ''' bound, so TFileInfo(15) allocates 16 key entries.
  ''' </summary>
  <StructLayout(LayoutKind.Sequential, Pack:=1)> Public Structure TFileInfo
    Public RecordSize As Short
    Public PageSize As Short
    Public NIndexes As Short
    Public NRecords As Integer
    Public Flags As Short
    Public Reserved As Short
    Public UnUsedPages As Short
    Public Keys() As TKeyInfo
    Public Sub New(ByVal NumberOfKeys As Short)
      ReDim Keys(NumberOfKeys)
    End Sub
  End Structure
  ''' <summary>
  ''' Byte-packed layout for one key's statistics entry.
  ''' </summary>
  <StructLayout(LayoutKind.Sequential, Pack:=1)> Public Structure TKeyInfo
    Public KeyPosition As Short
    Public KeyLen As Short
    Public KeyFlags As Short
    Public NUniqueKeys As Integer
    Public ExtendedKeyType As Byte
    Public NullValue As Short
    Public Reserved As Short
    Public KeyNumber As Byte
    Public ACSNumber As Byte
  End Structure

#End Region

  ''' <summary>
  ''' Sent as the key-number argument of the open call; eNormal is another name for Normal.
  ''' </summary>
  Public Enum eOpenMode
    Normal = 0
    eNormal = Normal
    Accelerated = -1
    [ReadOnly] = -2
  End Enum

  ''' <summary>
  ''' One field's bounds; FieldIndex selects the field CheckRange decodes, and the bounds hold
  ''' values already converted by ConverteValorBtrieve where the setter applies it.
  ''' </summary>
  Public Class TRange
    Public FieldName As String
    Public FieldIndex As Integer
    Public MinValue As Object
    Public MaxValue As Object
    Public MinInclusive As Boolean
    Public MaxInclusive As Boolean
    Public FieldType As TBtrieveFieldType
  End Class

End Class
