' Wraps the Btrieve record manager, reached through BTRCALL in WBTRV32.DLL, behind a
' record-at-a-time table object. TableDef holds the layout: each field has an offset, size and
' type, and each index has an ordered field list and a key number. That layout converts between
' the raw data buffer the engine fills and the Row array of values callers read and write.
' Navigation calls (MoveFirst, MoveNext, Seek, the Position setter) pass the position block and
' buffers to the engine, then RetrieveValues decodes Buffer into Row. Writes run the other way:
' UpdateValues encodes Row into Buffer before B_UPDATE or B_INSERT. Fields and indexes must be
' defined before Open, because Open sizes Row from the field count. Optional ranges (RangeField
' with the RangeMin/RangeMax flags) and an OrderBy list (ListaOrdenada) change how navigation
' behaves.
Imports System.Runtime.InteropServices

'V1.9 30/11/2007 TFile.Open: FileName vira opcional. Se for informado "", considera o FileName mandado
'                           no construtor da classe.
'                           Guarda o FileName mandado no construtor.
'                           Implementa IBtrvTable
'V1.8 28/09/2007 TFile.Seek():Seek com menos valores que os campos chave na busca
'V1.7 28/05/2007 TFile: possibilidade de criar TableDef externamente
'             Seek: Seek apenas com Mais valores que o Índice. exemplo: busca por RegistroCliente+NumVendedor, quando o indice é apenas RegistroCliente
'V1.6 11/10/2006 Seek: Type safe programming Debug.Assert não compila caso tipos incompatíveis, caso os utilizemos
'V1.5 18/08/2006 BtrvDataReader+BtrsView
'V1.4 07/07/2006 Suporte a campos note
'        08/07/2006 BtrvDataReader criado
'V1.3 26/06/2006 Suporte a chave composta.
'        28/06/2006 Refatoração : Classes serão destruidas por tPESys
'V1.2 06/06/2006 Alterações para compatibilidade com SQL server

''' Component TBtrvTable
''' <remarks> Classe cliente de BTrieve. Usa a API WBTRV32.DLL
''' </remarks>
Partial Public Class BtrvTable
    '############################################################################
    Implements IDisposable
    Implements IBtrvTable


#Region "COMMON"

#Region "ENUMS"
    ''' <enumeration>
    ''' </enumeration>
    Public Enum eOpenMode
        ''' <summary>
        ''' Open passes the mode as the key-number argument of B_OPEN. Normal (0) also acts as "not
        ''' given": Open then keeps whatever was set through OpenMode.
        ''' </summary>
        Normal = 0
        Accelerated = -1
        [ReadOnly] = -2
    End Enum
    ''' <summary>
    ''' Chooses what Update sends: btrEdit issues B_UPDATE, btrAddNew issues B_INSERT. AddNew sets
    ''' btrAddNew; every successful positioning call sets btrEdit.
    ''' </summary>
    Public Enum EditModes
        btrEdit
        btrAddNew
    End Enum
    Public Enum DestinationBuffer
        btrDataBuffer
        btrKeyBuffer
    End Enum
#End Region


#End Region

#Region "VARIABLES"
    'BtrieveBuffer
    Private PBlock() As Byte ' Position Block de 128 bytes
    ''' <summary>
    ''' Data buffer exchanged with the engine. Open resizes it once the record size is known, and
    ''' every field is decoded from and encoded into it at its own offset. The Position setter also
    ''' borrows its first four bytes to carry a record position.
    ''' </summary>
    Private Buffer() As Byte '                     Data Buffer
    ''' <summary>
    ''' Key buffer filled by CopyValuesToKeyBuffer for Seek. Navigation calls that need no key still
    ''' pass it, with a length of 255.
    ''' </summary>
    Private KeyBuffer() As Byte '                     Key Buffer

    'Rows array (Data Buffer)
    Private Row() As Object

    'Working Auxiliary Vars
    Private Field As BtrieveField

    'Informações do arquivo (B_STAT)
    Private FileInfo As TFileInfo

    ''' <summary>
    ''' Set by MoveFirst and by a failed MovePrevious, cleared by a successful MoveLast or
    ''' MovePrevious.
    ''' </summary>
    Private mvarBOF As Boolean

    'O registro de dados foi alterado
    Private mvarDataChanged As Boolean


    'EOF:
    '   True o arquivo está posicionado no fim (Não há dados)
    '   False o arquivo é posicionado com os dados da consulta escolhida
    Private mvarEOF As Boolean
    ''' <summary>
    ''' Read by Update to choose between update and insert.
    ''' </summary>
    Private mvarEditMode As EditModes
    Private mvarEnableEvents As Boolean

    'Guarda o nome do arquivo .dat
    Private mvarFileName As String

    'Guarda o índice corrente
    Private mvarIndexNumber As Short
    ''' <summary>
    ''' Position in TableDef.Indexes of the index whose KeyNumber equals mvarIndexNumber, kept in
    ''' step by the IndexNumber setter. Seek and CopyValuesToKeyBuffer take the key's field list
    ''' from this entry, while the engine receives mvarIndexNumber.
    ''' </summary>
    Private mvarIndexPosition As Integer

    'Indica se o arquivo físico (.dat) já foi aberto (application.dcl)
    Private mvarIsOpen As Boolean

    Private mvarKeyField As String
    Private mvarNoMatch As Boolean

    'Guarda o método de abertura do arquivo
    Private mvarOpenMode As eOpenMode

    'Número da posição do registro
    Private mvarPosition As Integer

    'Guarda o número do último erro Btrieve
    Private mvarLastError As Integer

    'Indica se o arquivo é variavel (Notas/clob/Memo)
    'Para arquivo tamanho variavel o último campo aceita tamanho variavel (até 56kb),
    'definido no bloco de criação (Pascal ou CreateTable) por um valor negativo
    Private mvarIsVariableLength As Boolean
    ''' <summary>
    ''' In/out length for engine calls. Each read sets it to BufferLength so the engine may fill the
    ''' whole buffer, and the engine writes back the length it returned. For variable-length files,
    ''' GetBtrieveFieldValue subtracts the fixed size from it to find the length of the last field.
    ''' </summary>
    Private mvarRecordSize As Integer
    ''' <summary>
    ''' Fixed part of the record as reported by B_STAT; writes add the text length of the last field
    ''' to it for variable-length files.
    ''' </summary>
    Private mvarRecordSizeFixed As Integer

    'Tabela de definição
    Private mvarTableDef As BtrvTableDef

#Region "AUXILIARES"

    ''' <summary>
    ''' RangeMin and RangeMax say whether lower and upper bounds are enforced. They apply to every
    ''' entry in RangeField at once, not per field.
    ''' </summary>
    Private RangeMin As Boolean
    Private RangeMax As Boolean
    ''' <summary>
    ''' One TRange per bounded field, in the order the Set*Range calls added them. MoveFirst and
    ''' MoveLast pass their values to Seek in that order.
    ''' </summary>
    Private RangeField As List(Of TRange)

    'Working Auxiliary Vars
    Private i As Integer
    ''' <summary>
    ''' Instance-level scratch values shared by the decode and encode routines (CopyFieldToBuffer
    ''' even uses the class field i as its loop counter), so two calls on the same instance at once
    ''' would overwrite each other's work.
    ''' </summary>
    Private Aux As Integer
    Private OffSet As Integer
    Private VSingle As Single
    Private VDouble As Double
    Private VInt16 As Int16
    Private VInt32 As Int32
    Private VDate As Date
    Private BufferLength As Integer
    Private StrAux As Text.StringBuilder
    ''' <summary>
    ''' Built by OrderBy: maps a composite text key to a record position. While it is not Nothing,
    ''' MoveFirst and MoveLast only move PosicaoLista and make no engine call.
    ''' </summary>
    Private ListaOrdenada As Generic.SortedDictionary(Of String, Integer)
    ''' <summary>
    ''' Cursor into ListaOrdenada; MoveFirst sets it to 0, MoveLast to Count - 1.
    ''' </summary>
    Private PosicaoLista As Integer
#End Region

#End Region

#Region "FUNCTIONS PRIVATE"

#Region "API WBTRV32 32 bit DECLARATIONS"
    ''' <summary>
    ''' Btrieve operation codes, passed as the first argument of every BtrCall.
    ''' </summary>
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
    Private Const B_GET_POSITION As Short = 22
    Private Const B_GET_DIRECT As Short = 23

    ''' <summary>
    ''' Overload with the key as an ANSI string and the key number typed as eOpenMode. Open and
    ''' Close use it to pass the file name in the key buffer and the open mode in the key-number
    ''' slot.
    ''' </summary>
    <DllImport("WBTRV32.DLL", EntryPoint:="BTRCALL", CharSet:=CharSet.Ansi), System.Security.SuppressUnmanagedCodeSecurity(), System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.Assert, UnmanagedCode:=True)> _
    Private Shared Function BtrCall(ByVal OP As Short, ByVal Pb() As Byte, ByVal DataBuf() As Byte, ByRef DataBufLen As Short, ByVal KeyBuf As String, ByVal KeyBufLen As Short, ByVal KeyNum As eOpenMode) As Short
    End Function

    ''' <summary>
    ''' Overload with byte-array data and key buffers and an Integer in/out length. All navigation,
    ''' seek and write calls use it.
    ''' </summary>
    <DllImport("WBTRV32.DLL", EntryPoint:="BTRCALL", CharSet:=CharSet.Ansi), System.Security.SuppressUnmanagedCodeSecurity(), System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.Assert, UnmanagedCode:=True)> _
    Private Shared Function BtrCall(ByVal OP As Short, ByVal Pb() As Byte, ByVal DataBuf() As Byte, ByRef DataBufLen As Integer, ByVal KeyBuf() As Byte, ByVal KeyBufLen As Short, ByVal KeyNum As Short) As Short
    End Function

    ''' <summary>
    ''' Overload that marshals the data buffer as a TFileInfo structure.
    ''' </summary>
    <DllImport("WBTRV32.DLL", EntryPoint:="BTRCALL", CharSet:=CharSet.Ansi), System.Security.SuppressUnmanagedCodeSecurity(), System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.Assert, UnmanagedCode:=True)> _
    Private Shared Function BtrCall(ByVal OP As Short, ByVal Pb() As Byte, <Out()> ByVal DataBuf As TFileInfo, ByRef DataBufLen As Integer, ByVal KeyBuf() As Byte, ByVal KeyBufLen As Short, ByVal KeyNum As Short) As Short
    End Function

    ''' <summary>
    ''' Overload whose data buffer is a single Integer passed by reference. The Position getter uses
    ''' it so the engine writes the record position straight into that Integer.
    ''' </summary>
    <DllImport("WBTRV32.DLL", EntryPoint:="BTRCALL", CharSet:=CharSet.Ansi), System.Security.SuppressUnmanagedCodeSecurity(), System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.Assert, UnmanagedCode:=True)> _
    Private Shared Function BtrCall(ByVal OP As Short, ByVal Pb() As Byte, ByRef Pos As Integer, ByRef DataBufLen As Integer, ByVal KeyBuf() As Byte, ByVal KeyBufLen As Short, ByVal KeyNum As Short) As Short
    End Function
#End Region

#End Region

#Region "FUNCTIONS PUBLIC"

    ''' <summary>
    ''' Starts a new record: the next Update inserts instead of updating. Clear blanks both Row and
    ''' the field bytes in Buffer, so fields the caller never sets are written as spaces or zeros.
    ''' </summary>
    Public Sub AddNew() Implements IBtrvTable.AddNew
        mvarEditMode = EditModes.btrAddNew
        mvarDataChanged = False
        Clear()
    End Sub


    ''' <summary>
    ''' For each field, resets the Row entry and the field's bytes in Buffer. Reverse date, note and
    ''' string fields become "" with bytes set to 32 (space); every other type becomes 0 with zero
    ''' bytes. For example, a string field at offset 10 of size 5 sets Buffer(10) through Buffer(14)
    ''' to 32. Row and Buffer must already be sized, which Open does.
    ''' </summary>
    Public Sub Clear()
        Dim VField As BtrieveField
        Dim j As Integer
        Dim num As Integer = 0
        For i As Integer = 0 To FieldCount - 1
            VField = TableDef.Fields(i)
            Select Case VField.BtrieveType
                Case TBtrieveFieldType.TReverseDate, TBtrieveFieldType.TNote, TBtrieveFieldType.TString
                    Row(i) = ""
                    For j = VField.OffSet To VField.OffSet + VField.Size - 1
                        Buffer(j) = 32
                    Next
                Case Else
                    Row(i) = 0
                    For j = VField.OffSet To VField.OffSet + VField.Size - 1
                        Buffer(j) = 0
                    Next
            End Select

            num += VField.Size
        Next
    End Sub


    ''' <summary>
    ''' Always True; the table is always read through an index.
    ''' </summary>
    Public ReadOnly Property IsIndexed() As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Abre o arquivo físico .dat
    ''' </summary>
    ''' <param name="pFileName">Passar "" para usar o FileName informado no construtor</param>
    ''' <returns>0 se OK, ou nr. erro BTRV</returns>
    ''' <remarks></remarks>
    <System.Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.Assert, UnmanagedCode:=True)> _
    Public Function Open(Optional ByVal pFileName As String = "", Optional ByVal pOpenMode As BtrvTable.eOpenMode = eOpenMode.Normal) As Integer
        ' Row is sized from the field count at this moment, so AddField calls made after Open do
        ' not grow it.
        ReDim Row(TableDef.Fields.Count - 1)
        ' An empty argument keeps the name given to the constructor or through FileName.
        If pFileName <> "" Then mvarFileName = pFileName
        ' Normal keeps the mode already set through OpenMode.
        If pOpenMode <> eOpenMode.Normal Then mvarOpenMode = pOpenMode
        ' Temporary buffer for the open and stat calls; its length is also the data length passed
        ' to B_OPEN.
        ReDim Buffer(1920)
        ' The file name travels in the key buffer, with its length as the key length, and the open
        ' mode goes in the key-number slot.
        mvarLastError = BtrCall(B_OPEN, PBlock, Buffer, CShort(Buffer.Length), mvarFileName, CShort(mvarFileName.Length), Me.OpenMode)

        If mvarLastError = 0 Then
            ' B_STAT writes file statistics into Buffer. Its status replaces the open status, so
            ' IsOpen below follows the stat result. The record size is read little-endian from
            ' bytes 0 and 1: Buffer(0) = 44 and Buffer(1) = 1 give 44 + 256 = 300. The record
            ' count comes from bytes 6 to 9 and the flags from bytes 10 and 11.
            mvarLastError = BtrCall(B_STAT, PBlock, Buffer, 1920, Me.KeyBuffer, CShort(Me.KeyBuffer.Length), CShort(0))
            FileInfo.RecordSize = CShort(Buffer(0) + Buffer(1) * 256)
            FileInfo.NRecords = System.BitConverter.ToInt32(Buffer, 6)

            Dim Flags As Short
            Flags = Buffer(10) + Buffer(11) * 256 '
            ' Bit 0 of the flags marks variable-length records. These get a large buffer that can
            ' hold the variable tail; fixed files get RecordSize + 1 bytes, because ReDim takes
            ' the upper bound.
            If (Flags And 1) = 1 Then
                mvarIsVariableLength = True

                ReDim Buffer(57000)
            Else
                mvarIsVariableLength = False
                ReDim Buffer(FileInfo.RecordSize)
            End If
            ' Both sizes start at the fixed size. mvarRecordSize changes with every engine call;
            ' mvarRecordSizeFixed does not change until the next Open.
            mvarRecordSizeFixed = FileInfo.RecordSize
            mvarRecordSize = mvarRecordSizeFixed
        End If

        ' Every read later resets mvarRecordSize to this length. If the open failed, it is the
        ' length of the temporary buffer.
        BufferLength = Buffer.Length
        If mvarLastError = 0 Then
            mvarIsOpen = True
        Else
            mvarIsOpen = False
        End If
        Return mvarLastError
    End Function


    ''' <summary>
    ''' Fecha o arquivo físico
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Close()
        ' Only an open file is closed. If B_CLOSE fails, mvarIsOpen stays True, so a later Close
        ' or Dispose tries again.
        If mvarIsOpen = True Then
            mvarLastError = BtrCall(B_CLOSE, PBlock, Buffer, 0, mvarFileName, CShort(mvarFileName.Length), mvarOpenMode)
            If mvarLastError = 0 Then
                mvarIsOpen = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Positions on the first record of the current index, on the lower range bound, or at the
    ''' start of the OrderBy list. Returns 0 on success or the engine/range error.
    ''' </summary>
    Public Function MoveFirst() As Integer
        mvarRecordSize = BufferLength
        ' With an OrderBy list, only the list cursor moves. No engine call is made, so the success
        ' block below runs on whatever mvarLastError already holds.
        If Not ListaOrdenada Is Nothing Then
            PosicaoLista = 0
        Else
            If Not RangeMin Then
                mvarLastError = BtrCall(B_GET_FIRST, PBlock, Buffer, mvarRecordSize, KeyBuffer, 255, mvarIndexNumber)
            Else
                'Se há um RangeField coloca-se no ponto inicial do range
                If RangeField.Count = 1 Then
                    ' Single-field range: seek with ">=" or ">" depending on MinInclusive. Seek
                    ' then runs CheckRange, which also tests the upper bound, so a first hit above
                    ' the maximum becomes error 9.
                    mvarLastError = Me.Seek(IIf(RangeField(0).MinInclusive, ">=", ">"), RangeField(0).MinValue)
                    If mvarLastError = 0 Then
                        If Not CheckRange() Then mvarLastError = 9
                    End If
                ElseIf RangeField.Count > 1 Then
                    ' Composite range: one minimum per RangeField entry, in the order the entries
                    ' were added. Seek assigns Values(j) to index field j, so that order must
                    ' match the index. Inclusiveness is taken from the first entry only. With
                    ' bounds on A (min 1) and B (min 5), this seeks ">=" with {1, 5}. If RangeMin
                    ' is set but the list is empty, neither branch runs and mvarLastError is
                    ' unchanged.
                    Dim vet(RangeField.Count - 1)
                    For i As Integer = 0 To RangeField.Count - 1
                        vet(i) = RangeField(i).MinValue
                    Next
                    mvarLastError = Me.Seek(IIf(RangeField(0).MinInclusive, ">=", ">"), vet)
                    If mvarLastError = 0 Then
                        If Not CheckRange() Then mvarLastError = 9
                    End If
                End If

            End If
        End If
        ' Only a successful positioning decodes the record and resets the flags and edit mode.
        If mvarLastError = 0 Then
            RetrieveValues()

            'BOF vira true porque pode acontecer de já termos posicionado BOF porque MoveLast é anterior
            mvarBOF = True
            mvarEOF = False

            mvarEditMode = EditModes.btrEdit
            ' Reset even when no OrderBy list is active.
            PosicaoLista = 0

        End If
        Return (mvarLastError)
    End Function

    ''' <summary>
    ''' Mirror of MoveFirst toward the end. With an OrderBy list, the cursor goes to Count - 1,
    ''' which is -1 for an empty list.
    ''' </summary>
    Public Function MoveLast() As Integer
        Dim i As Integer
        mvarRecordSize = BufferLength
        If Not ListaOrdenada Is Nothing Then
            PosicaoLista = ListaOrdenada.Count - 1
        Else
            If Not RangeMax Then
                mvarLastError = BtrCall(B_GET_LAST, PBlock, Buffer, mvarRecordSize, KeyBuffer, 255, mvarIndexNumber)
            Else
                'Se há um RangeField coloca-se no ponto final do range
                If RangeField.Count = 1 Then
                    ' Single-field range: seek with "<=" or "<" depending on MaxInclusive, then
                    ' CheckRange also tests the lower bound.
                    mvarLastError = Me.Seek(IIf(RangeField(0).MaxInclusive, "<=", "<"), RangeField(0).MaxValue)
                    If mvarLastError = 0 Then
                        If Not CheckRange() Then mvarLastError = 9
                    End If
                ElseIf RangeField.Count > 1 Then
                    ' Composite range: one maximum per RangeField entry, in the order the entries
                    ' were added; inclusiveness comes from the first entry.
                    Dim vet(RangeField.Count - 1)
                    For i = 0 To RangeField.Count - 1
                        vet(i) = RangeField(i).MaxValue
                    Next
                    mvarLastError = Me.Seek(IIf(RangeField(0).MaxInclusive, "<=", "<"), vet)
                    If mvarLastError = 0 Then
                        If Not CheckRange() Then mvarLastError = 9
                    End If
                End If

            End If
        End If
        If mvarLastError = 0 Then
            RetrieveValues()
            mvarEOF = True
            'EOF vira true porque pode acontecer de já termos posicionado eof porque moveNext é posterior
            mvarBOF = False

            mvarEditMode = EditModes.btrEdit
        End If
        Return mvarLastError
    End Function

    ''' <summary>
    ''' Move to next record according to index
    ''' </summary>
    ''' <remarks>
    ''' Respects IndexNumber. Sets Eof=True
    ''' </remarks>
    Public Function MoveNext() As Integer
        mvarRecordSize = BufferLength
        ' Steps from the engine's current position along mvarIndexNumber. The OrderBy list is not
        ' consulted, so this always follows index order.
        mvarLastError = BtrCall(B_GET_NEXT, PBlock, Buffer, mvarRecordSize, KeyBuffer, 255, mvarIndexNumber)
        If mvarLastError = 0 Then
            ' When a range is active and the next record falls outside it, B_GET_PREV steps back
            ' so the engine stays on the last record inside the range. The result is then forced
            ' to 9, whatever the step back returned.
            If (RangeMin Or RangeMax) Then
                If Not CheckRange() Then
                    mvarRecordSize = BufferLength
                    mvarLastError = BtrCall(B_GET_PREV, PBlock, Buffer, mvarRecordSize, KeyBuffer, 255, mvarIndexNumber)
                    mvarLastError = 9
                End If
            End If
        End If
        ' Any failure, including leaving the range, sets EOF. Success decodes the record but does
        ' not clear EOF.
        If mvarLastError = 0 Then
            RetrieveValues()
        Else
            mvarEOF = True
        End If

        Return mvarLastError
    End Function

    ''' <summary>
    ''' Move to previous record according to index
    ''' </summary>
    ''' <remarks>
    ''' Respects IndexNumber. Sets Bof=True
    ''' </remarks>
    Public Function MovePrevious() As Integer
        mvarRecordSize = BufferLength
        ' Assigned through the LastError property, which writes the same mvarLastError field read
        ' below.
        LastError = BtrCall(B_GET_PREV, PBlock, Buffer, mvarRecordSize, KeyBuffer, 255, mvarIndexNumber)

        If mvarLastError = 0 Then
            ' CheckRange returns True when RangeField is empty or neither flag is set, so calling
            ' it without the range flags changes nothing.
            If Not CheckRange() Then
                ' Leaving the range steps forward again with MoveNext, which also reloads Row from
                ' the in-range record. Its status is then replaced by 9, so BOF becomes True.
                MoveNext()
                mvarLastError = 9
            End If
        End If
        ' A successful move back clears both end flags and returns to edit mode.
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
    ''' Localiza um registro no arquivo
    ''' </summary>
    ''' <param name="Op">Código da operação:
    ''' <code>
    '''          "=" igual
    '''          "&GT;" maior,
    '''          "&GT;=" maior ou igual
    '''          "&lt;" menor
    '''          "&lt;=" menor ou igual
    ''' </code>
    ''' </param>
    ''' <param name="Values">Valores separados por campo. Obs.: Já vi alguém chamar Seek(op, values(0))</param>
    ''' <returns>Se Campos.Length=Values.Length, Seek é mais veloz. Seek vai fazer sequencial interno por campos
    ''' restantes até achar</returns>
    ''' <example>
    ''' 
    '''   <code>
    '''     Dim table as TableWorker=me.tableWorkerManager("ItensPedido")
    '''     table.indexnumber = 0
    '''     table.seek("=",pedido.codigo, item.codigo)
    '''   </code>
    ''' [Alternativamente:]
    '''   <code>
    '''     table.indexname="pedidos"
    '''     table.seek("=",pedido.codigo, item.codigo)
    '''   </code>
    '''  
    ''' </example>
    ''' 
    Public Function Seek(ByVal op As String, ByVal ParamArray Values() As Object) As Integer
        Dim auxlen As Integer

        ' Builds the key from the values. auxlen is the full key length of the current index, not
        ' the length of the values given.
        auxlen = CopyValuesToKeyBuffer(Values)
        mvarRecordSize = BufferLength
        Select Case op
            Case "="
                ' "=" uses B_GET_EQUAL only when a value is given for every index field. With
                ' fewer values, the key parts not given keep their space or zero fill and B_GET_GE
                ' is used. For an index (CLIENTE, VENDEDOR), Seek("=", 7) lands on the first
                ' record with CLIENTE >= 7, which may have a larger CLIENTE because no equality
                ' test follows.
                If CType(TableDef.Indexes(mvarIndexPosition), BtrieveIndex).Fields.Length = Values.Length Then
                    LastError = BtrCall(B_GET_EQUAL, PBlock, Buffer, mvarRecordSize, KeyBuffer, auxlen, mvarIndexNumber)
                Else
                    LastError = BtrCall(B_GET_GE, PBlock, Buffer, mvarRecordSize, KeyBuffer, auxlen, mvarIndexNumber)
                End If
            Case ">"
                LastError = BtrCall(B_GET_GREATER, PBlock, Buffer, mvarRecordSize, KeyBuffer, auxlen, mvarIndexNumber)
            Case "<"
                LastError = BtrCall(B_GET_LESS, PBlock, Buffer, mvarRecordSize, KeyBuffer, auxlen, mvarIndexNumber)
            Case "<="
                LastError = BtrCall(B_GET_LE, PBlock, Buffer, mvarRecordSize, KeyBuffer, auxlen, mvarIndexNumber)
            Case ">="
                LastError = BtrCall(B_GET_GE, PBlock, Buffer, mvarRecordSize, KeyBuffer, auxlen, mvarIndexNumber)
        End Select
        ' Any other op string makes no engine call and leaves LastError unchanged. A record found
        ' outside the active range is reported as 9 and Row is not refreshed, even though the
        ' engine has already moved to it.
        If mvarLastError = 0 Then
            If Not CheckRange() Then mvarLastError = 9
            If mvarLastError = 0 Then
                RetrieveValues()
                mvarEditMode = EditModes.btrEdit
                mvarEOF = False
            End If
        End If

        Return mvarLastError
    End Function

    ''' <summary>
    ''' Sorts by the comma-separated fields. If an index matches them, it switches to that index;
    ''' otherwise it reads every in-range record once and builds ListaOrdenada, keyed by field text
    ''' and mapped to record position.
    ''' </summary>
    Public Sub OrderBy(ByVal SortFields As String) Implements IBtrvTable.OrderBy
        Dim KeyNumber As Integer
        Dim i As Integer
        Dim FieldValue As String
        Dim VFields() As String
        ' Split on commas with no trimming, so names must match the index field names exactly.
        VFields = SortFields.Split(",")
        KeyNumber = Me.KeyNumber(VFields)
        ' An index whose fields equal the list, or begin with it, is used directly, and the method
        ' returns without building a list.
        If KeyNumber <> -1 Then
            Me.IndexNumber = KeyNumber
            Exit Sub
        End If

        ' An existing dictionary is cleared and reused; otherwise one is created.
        If Not ListaOrdenada Is Nothing Then
            ListaOrdenada.Clear()
        Else
            ListaOrdenada = New Generic.SortedDictionary(Of String, Integer)
        End If
        ' The list is set aside while it is filled, so MoveFirst reads the first record.
        Dim Lista As Generic.SortedDictionary(Of String, Integer) = ListaOrdenada
        ListaOrdenada = Nothing
        MoveFirst()
        ' Walks the records in current index order. MoveNext sets EOF on the first failure,
        ' including leaving the range.
        While Not EOF
            If CheckRange() Then
                FieldValue = ""

                For i = 0 To VFields.Length - 1
                    ' Each field adds its value and "|", and the record position ends the key, so
                    ' no two records give the same key, which Add would reject. Fields A = "X" and
                    ' B = "Y" at position 100 give "X|Y|100". Keys sort as text, so a numeric field
                    ' holding 10 sorts before 9.
                    FieldValue = FieldValue & Me.FieldValue(VFields(i)) & "|"
                Next
                FieldValue = FieldValue & Me.Position
                ' Position is read from the engine on every use: one B_GET_POSITION for the key and
                ' one more here.
                Lista.Add(FieldValue, Me.Position)
            End If
            MoveNext()
        End While
        ' From here on, MoveFirst and MoveLast only move PosicaoLista.
        ListaOrdenada = Lista
    End Sub


    ''' <summary>
    ''' Atualiza o registro corrente
    ''' </summary>
    ''' <returns>0 (zero) se OK</returns>
    Public Function Update() As Integer
        ' Encodes the whole Row into Buffer first, so every field is written, changed or not.
        UpdateValues()
        ' A variable-length record is sent as the fixed part plus one byte per character of the
        ' last field. A fixed size of 300 and a note "abc" send 303 bytes.
        If mvarIsVariableLength Then
            mvarRecordSize = mvarRecordSizeFixed + Row(FieldCount - 1).ToString().Length
        Else
            mvarRecordSize = Me.mvarRecordSizeFixed
        End If
        ' The edit mode picks the operation. Both calls pass key number -1.
        If mvarEditMode = BtrvTable.EditModes.btrEdit Then
            mvarLastError = BtrCall(B_UPDATE, PBlock, Buffer, mvarRecordSize, KeyBuffer, 255, -1)
        Else
            mvarLastError = BtrCall(B_INSERT, PBlock, Buffer, mvarRecordSize, KeyBuffer, 255, -1)
        End If

        ' Success only clears mvarDataChanged and leaves the edit mode alone. After AddNew, each
        ' further Update issues another insert until a positioning call sets btrEdit.
        If mvarLastError = 0 Then
            mvarDataChanged = False
        End If
        Return mvarLastError
    End Function

    ''' <summary>
    ''' Always inserts, whatever the edit mode, after encoding Row into Buffer.
    ''' </summary>
    Public Function Insert() As Integer
        UpdateValues()
        If mvarIsVariableLength Then
            mvarRecordSize = mvarRecordSizeFixed + Row(FieldCount - 1).ToString().Length
        Else
            mvarRecordSize = Me.mvarRecordSizeFixed
        End If
        mvarLastError = BtrCall(B_INSERT, PBlock, Buffer, mvarRecordSize, KeyBuffer, 255, -1)
        If mvarLastError = 0 Then
            mvarDataChanged = False
        End If
        Return mvarLastError
    End Function

    ''' <summary>
    ''' Deletes the record the engine is positioned on. Row is not encoded first; it only supplies
    ''' the length of the last field for variable-length files.
    ''' </summary>
    Public Function Delete() As Integer
        If mvarIsVariableLength Then
            mvarRecordSize = mvarRecordSizeFixed + Row(FieldCount - 1).ToString().Length
        Else
            mvarRecordSize = Me.mvarRecordSizeFixed
        End If
        mvarLastError = BtrCall(B_DELETE, PBlock, Buffer, mvarRecordSize, KeyBuffer, 255, -1)
        If mvarLastError = 0 Then
            mvarDataChanged = False
        End If
        Return mvarLastError
    End Function

    ''' <summary>
    ''' Retorna o conteúdo dos campos do registro corrente
    ''' </summary>
    ''' <param name="pRow">Um vetor Objeto</param>
    ''' <remarks>
    ''' <example>
    ''' <code>
    ''' Dim data as object()
    ''' item.GetFieldValues(data)
    ''' </code>
    ''' </example>
    ''' </remarks>
    Public Sub GetFieldValues(ByVal pRow() As Object) Implements IBtrvTable.GetFieldValues
        ' Copies Row.Length entries. pRow must already be at least that long.
        Array.Copy(Row, pRow, Row.Length)
    End Sub

    Public Property BOF() As Boolean Implements IBtrvTable.BOF
        Get
            Return mvarBOF
        End Get
        Set(ByVal Value As Boolean)
            mvarBOF = Value
        End Set
    End Property

    Public Property EOF() As Boolean Implements IBtrvTable.EOF
        Get
            Return mvarEOF
        End Get

        Set(ByVal Value As Boolean)
            mvarEOF = Value
        End Set
    End Property

    Public Property FileName() As String Implements IBtrvTable.FileName
        Get
            Return mvarFileName
        End Get

        Set(ByVal Value As String)
            mvarFileName = Value
        End Set
    End Property

#Region "PROPERTIES OF THE FIELD DEFINITIONS"

    ''' <summary>
    ''' Field definitions are read from TableDef.Fields. AddField stores names in upper case, so a
    ''' name lookup with other casing may not match.
    ''' </summary>
    Public ReadOnly Property FieldName(ByVal Index As Integer) As String Implements IBtrvTable.FieldName
        Get
            Return TableDef.Fields(Index).Name
        End Get
    End Property


    ''' <summary>
    ''' Returns a System type of a give field
    ''' </summary>
    ''' <param name="Index">Field number</param>
    ''' <returns>System type of the field</returns>
    Public ReadOnly Property FieldType(ByVal Index As Integer) As System.Type Implements IBtrvTable.FieldType
        Get
            Return TableDef.Fields(Index).Type
        End Get
    End Property

    ''' <summary>
    ''' Returns a System type of a give field
    ''' </summary>
    ''' <param name="FieldName">Field name</param>
    ''' <returns>System type of the field</returns>
    Public ReadOnly Property FieldType(ByVal FieldName As String) As System.Type Implements IBtrvTable.FieldType
        Get
            Return TableDef.Fields(FieldName).Type
        End Get
    End Property


    ''' <summary>
    ''' Size of field
    ''' </summary>
    ''' <param name="Index">Field number</param>
    ''' <returns>Size of field</returns>
    Public ReadOnly Property FieldSize(ByVal Index As Integer) As Integer Implements IBtrvTable.FieldSize
        Get
            Return TableDef.Fields(Index).Size
        End Get
    End Property

    ''' <summary>
    ''' Size of field
    ''' </summary>
    ''' <param name="FieldName">Field name</param>
    ''' <returns>Size of field</returns>
    Public ReadOnly Property FieldSize(ByVal FieldName As String) As Integer Implements IBtrvTable.FieldSize
        Get
            Return TableDef.Fields(FieldName).Size
        End Get
    End Property


    ''' <summary>
    ''' Returns a TBtrieveFieldType of a give field
    ''' </summary>
    ''' <param name="Index">Field number</param>
    ''' <returns>TBtrieveFieldType of the field</returns>
    Public ReadOnly Property FieldBtrieveType(ByVal Index As Integer) As TBtrieveFieldType Implements IBtrvTable.FieldBtrieveType
        Get
            Return TableDef.Fields(Index).BtrieveType
        End Get
    End Property

    ''' <summary>
    ''' Returns a TBtrieveFieldType of a give field
    ''' </summary>
    ''' <param name="FieldName">Field name</param>
    ''' <returns>TBtrieveFieldType of the field</returns>
    Public ReadOnly Property FieldBtrieveType(ByVal FieldName As String) As TBtrieveFieldType Implements IBtrvTable.FieldBtrieveType
        Get
            Return TableDef.Fields(FieldName).BtrieveType
        End Get
    End Property


    ''' <summary>
    ''' Gets the Index number of a field
    ''' </summary>
    ''' <param name="Name">Field name</param>
    ''' <returns>The index number. If -1, invalid name</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property FieldIndex(ByVal Name As String) As Integer
        Get
            ' -1 when no field has this name.
            Return TableDef.Fields.GetIndex(Name)
        End Get
    End Property

    ''' <summary>
    ''' Checa a existência de um campo
    ''' </summary>
    ''' <param name="FieldName">Field name</param>
    ''' <returns>TRUE se o campo existir</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsField(ByVal FieldName As String) As Boolean
        Get
            Return TableDef.Fields.Contains(FieldName)
        End Get
    End Property


#End Region


#Region "PROPERTIES OF THE INDEX OBJECTS"
    ''' <summary>
    ''' Returns the KeyNumber of a given FieldName[]
    ''' </summary>
    ''' <param name="FieldName">FieldName[]</param>
    ''' <returns>-1 if KeyField[] invalid. Else returns KeyNumber</returns>
    Public ReadOnly Property KeyNumber(ByVal ParamArray FieldName() As Object) As Integer Implements IBtrvTable.KeyNumber
        Get
            ' Finds the key number of an index whose fields match the given names, or -1.
            Dim ChaveMatch As String
            Dim Result As Integer = -1
            Dim indice As Integer
            Dim j As Integer
            Dim IndiceAtual As BtrieveIndex
            Dim ChaveAtual As String
            ChaveMatch = ""

            ' Joins the names with no separator and stops at the first empty name, so ("AB", "C")
            ' and ("A", "BC") both give "ABC".
            For indice = 0 To FieldName.Length - 1
                If FieldName(indice) <> "" Then
                    ChaveMatch += FieldName(indice)
                Else
                    Exit For
                End If

            Next

            ' An exact match returns at once. Otherwise, an index whose joined names begin with
            ' the joined query is remembered, and the last such index wins. With indexes 0 (A, B)
            ' and 1 (A, C), the query A returns 1. The prefix test is on characters, not whole
            ' names.
            For indice = 0 To TableDef.Indexes.Count - 1
                IndiceAtual = TableDef.Indexes(indice)
                ChaveAtual = ""
                For j = 0 To IndiceAtual.Fields.Length - 1
                    If IndiceAtual.Fields(j) = "" Then Exit For
                    ChaveAtual += IndiceAtual.Fields(j)
                Next

                If ChaveMatch = ChaveAtual Then
                    Return IndiceAtual.KeyNumber
                ElseIf ChaveAtual.Length > ChaveMatch.Length Then
                    If ChaveMatch = ChaveAtual.Substring(0, ChaveMatch.Length) Then
                        Result = IndiceAtual.KeyNumber
                    End If
                End If
            Next
            If Result <> -1 Then Return Result
            Return -1
        End Get
    End Property

    ''' <summary>
    ''' Checks if KeyFields list constitute a valid key
    ''' </summary>
    ''' <param name="FieldName">The list of fields of the key</param>
    ''' <returns>True if the list of KeyFields constitutes a valid key</returns>
    Public ReadOnly Property IsKey(ByVal ParamArray FieldName() As String) As Boolean Implements IBtrvTable.IsKey
        Get
            ' Passes the string array on as the ParamArray of KeyNumber.
            Return KeyNumber(FieldName) <> -1
        End Get
    End Property

    ''' <summary>
    ''' Returns an array containing indexes objects
    ''' </summary>
    Public ReadOnly Property Indexes() As ArrayList Implements IBtrvTable.Indexes
        Get
            Return TableDef.Indexes
        End Get
    End Property

#End Region


#Region "PROPERTIES OF THE TABLE OBJECT"

    Public Property IsOpen() As Boolean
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

    Public Property LastError() As Integer Implements IBtrvTable.LastError
        Get
            Return mvarLastError
        End Get

        Set(ByVal Value As Integer)
            mvarLastError = Value
        End Set
    End Property

    Public Property OpenMode() As eOpenMode
        Get
            Return mvarOpenMode
        End Get

        Set(ByVal Value As eOpenMode)
            mvarOpenMode = Value
        End Set
    End Property


    ''' <summary>
    ''' Record position of the current record: the engine's position and, when setting, the record
    ''' to fetch.
    ''' </summary>
    Public Property Position() As Integer
        Get
            Dim NewPosition As Integer
            Dim Length As Integer

            ' Len of an Integer is 4, the length of the position the engine returns.
            Length = Len(NewPosition)


            ' Each read of Position is an engine call that overwrites LastError. On failure it
            ' returns 0, so 0 doubles as the failure value.
            mvarLastError = BtrCall(B_GET_POSITION, PBlock, NewPosition, Length, Me.KeyBuffer, 255, 0)

            If mvarLastError = 0 Then
                Return NewPosition
            Else
                Return 0
            End If
        End Get
        Set(ByVal Value As Integer)
            ' Writes the position into the first four bytes of Buffer, low byte first, and fetches
            ' that record with B_GET_DIRECT. For 70000: 70000 \ 16777216 = 0, then 70000 \ 65536 =
            ' 1, remainder 4464, 4464 \ 256 = 17, remainder 112, giving bytes 112, 17, 1, 0. A
            ' negative value fails in the Byte conversion.
            Dim Dt As Byte
            Dim Length As Integer
            Dim NewPosition As Integer = Value
            ' Uses the shared scratch field OffSet, always 0 here.
            OffSet = 0
            Dt = NewPosition \ 16777216
            Buffer(OffSet + 3) = Dt
            NewPosition = NewPosition Mod 16777216
            Dt = NewPosition \ 65536
            Buffer(OffSet + 2) = Dt
            NewPosition = NewPosition Mod 65536
            Dt = NewPosition \ 256
            Buffer(OffSet + 1) = Dt
            Dt = NewPosition Mod 256
            Buffer(OffSet) = Dt
            Length = Len(Length)
            mvarRecordSize = BufferLength

            mvarLastError = BtrCall(B_GET_DIRECT, PBlock, Buffer, mvarRecordSize, KeyBuffer, 255, mvarIndexNumber)
            If mvarLastError = 0 Then
                ' A record outside the active range is reported as 9 and Row is not refreshed.
                If Not CheckRange() Then mvarLastError = 9
                If mvarLastError = 0 Then
                    RetrieveValues()
                    mvarEditMode = EditModes.btrEdit
                    mvarEOF = False
                End If
            End If

        End Set
    End Property


    Public Property IndexNumber() As Short
        Get
            Return mvarIndexNumber
        End Get

        Set(ByVal Value As Short)
            ' Also finds the list position of the index with this KeyNumber. When none matches,
            ' the position stays 0, so Seek builds its key from the first index's fields.
            mvarIndexNumber = Value

            mvarIndexPosition = 0
            Dim i As Integer
            For i = 0 To Indexes.Count - 1
                If CType(Indexes(i), BtrieveIndex).KeyNumber = Value Then
                    mvarIndexPosition = i
                    Exit For
                End If
            Next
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


#End Region


    ''' <summary>
    ''' Adds a field definition keyed by its upper-cased name; Caption keeps the name as given. It
    ''' must be called before Open, which sizes Row.
    ''' </summary>
    Public Sub AddField(ByVal FieldName As String, ByVal FieldType As System.Type, ByVal FieldOffSet As Integer, ByVal FieldSize As Integer) Implements IBtrvTable.AddField
        Dim F As New BtrieveField
        F.Name = FieldName.ToUpper
        F.Size = FieldSize
        F.Caption = FieldName
        F.OffSet = FieldOffSet
        F.Type = FieldType
        TableDef.Fields.Add(F.Name, F)
    End Sub

    Public Sub AddField(ByVal FieldName As String, ByVal FieldType As System.Type, ByVal FieldOffSet As Integer) Implements IBtrvTable.AddField
        ' Same as above with a size of 0.
        AddField(FieldName, FieldType, FieldOffSet, 0)
    End Sub

    Public Sub AddIndex(ByVal IndexName As String, ByVal KeyNumber As Integer, ByVal ParamArray FieldNames() As String) Implements IBtrvTable.AddIndex
        ' Appends the index with its key number and ordered field names. That order is the key
        ' layout Seek and CopyValuesToKeyBuffer use.
        TableDef.Indexes.Add(New BtrieveIndex(IndexName, FieldNames, KeyNumber))
    End Sub

    Public Sub AddIndex(ByVal IndexName As String, ByVal ParamArray FieldNames() As String) Implements IBtrvTable.AddIndex
        ' The key number defaults to the current index count, so indexes added in order get 0, 1,
        ' 2 and so on.
        AddIndex(IndexName, TableDef.Indexes.Count, FieldNames)
    End Sub


    ''' <summary>
    ''' Returns the value of a field
    ''' </summary>
    ''' <param name="FieldName">The field name</param>
    ''' <value>Value to be assigned</value>
    ''' <returns>The value of the field</returns>
    ''' <remarks>Returns null if field index invalid</remarks>
    Public Property FieldValue(ByVal FieldName As String) As Object Implements IBtrvTable.FieldValue
        Get
            ' Reads and writes Row only. Buffer is untouched until Update or Insert encodes Row
            ' into it.
            Dim i As Integer = TableDef.Fields.GetIndex(FieldName)

            If i <> -1 Then
                Return Row(i)
            Else
                Return Nothing
            End If
        End Get

        Set(ByVal Value As Object)
            Dim i As Integer = TableDef.Fields.GetIndex(FieldName)

            ' An unknown name is ignored silently on write and returns Nothing on read.
            If i <> -1 Then
                Row(i) = Value
            End If
        End Set
    End Property

    Public Property FieldValue(ByVal FieldIndex As Integer) As Object Implements IBtrvTable.FieldValue
        Get
            ' An out-of-range index returns Nothing on read. The setter does no such check, so
            ' there it raises the array's own exception.
            If FieldIndex >= 0 AndAlso FieldIndex < Row.Length Then
                Return Row(FieldIndex)
            Else
                Return Nothing
            End If
        End Get

        Set(ByVal Value As Object)
            Row(FieldIndex) = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets the number of defined fields 
    ''' </summary>
    Public ReadOnly Property FieldCount() As Integer Implements IBtrvTable.FieldCount
        Get
            Return TableDef.Fields.Count
        End Get
    End Property

    Public Property TableDef() As BtrvTableDef Implements IBtrvTable.TableDef
        Get
            ' Created empty on first use, so fields and indexes can be added without passing a
            ' definition to the constructor.
            If mvarTableDef Is Nothing Then mvarTableDef = New BtrvTableDef
            Return mvarTableDef
        End Get

        Set(ByVal Value As BtrvTableDef)
            mvarTableDef = Value
        End Set
    End Property

    Public Property RecordSize() As Short Implements IBtrvTable.RecordSize
        Get
            ' Length of the last engine transfer, narrowed from Integer to Short.
            Return mvarRecordSize
        End Get
        Set(ByVal value As Short)
            mvarRecordSize = value
        End Set
    End Property

    Public ReadOnly Property RecordSizeFixed() As Short Implements IBtrvTable.RecordSizeFixed
        Get
            Return mvarRecordSizeFixed
        End Get
    End Property

#End Region

#Region "FRIEND"


#End Region

#Region "FUNCTIONS PRIVATE"

    ''' <summary>
    ''' Decodes one field of Buffer, at its offset and by its Btrieve type, into a .NET value.
    ''' Integers and floats are raw memory copies; strings use the system ANSI encoding with
    ''' trailing blanks trimmed; the date kinds are rebuilt as text or Date.
    ''' </summary>
    Private Function GetBtrieveFieldValue(ByVal FieldIndex As Integer) As Object
        Field = TableDef.Fields(FieldIndex)
        OffSet = Field.OffSet

        Select Case Field.BtrieveType
            Case TBtrieveFieldType.TInt32
                ' Copies 4 raw bytes into VInt32, so the stored value is read in the machine's
                ' byte order.
                Call CopyMemByteArray(VInt32, Buffer(OffSet), 4)
                Return VInt32
            Case TBtrieveFieldType.TInt16
                Call CopyMemByteArray(VInt16, Buffer(OffSet), 2)
                Return VInt16
            Case TBtrieveFieldType.TByte
                Return Buffer(OffSet)
            Case TBtrieveFieldType.TString, TBtrieveFieldType.TNote
                ' The last field of a variable-length record runs to the end of the data the
                ' engine returned. A read of 312 bytes with a fixed size of 300 gives a 12-byte
                ' field.
                If mvarIsVariableLength AndAlso FieldIndex = FieldCount - 1 Then
                    Return System.Text.Encoding.Default.GetString(Buffer, OffSet, mvarRecordSize - Me.mvarRecordSizeFixed).TrimEnd()
                Else
                    Return System.Text.Encoding.Default.GetString(Buffer, OffSet, Field.Size).TrimEnd()
                End If
            Case TBtrieveFieldType.TReverseDate
                ' Stored as 8 characters in "yyyymmdd" order.
                Dim sDat As String = System.Text.Encoding.Default.GetString(Buffer, OffSet, Field.Size)

                If sDat.Length = 8 Then
                    ' All underscores or all blanks mean no date: Date.MinValue or "" depending on
                    ' DatesAsDateType.
                    If sDat = "________" OrElse sDat.Trim = "" Then
                        If Me.DatesAsDateType Then
                            Return Date.MinValue
                        Else
                            Return ""
                        End If
                    End If
                    ' Rearranges the characters into "dd/mm/yyyy": day from 6-7, month from 4-5,
                    ' year from 0-3.
                    StrAux = New Text.StringBuilder
                    ''"yyyymmdd"
                    StrAux.Append(sDat, 6, 2)
                    StrAux.Append("/")
                    StrAux.Append(sDat, 4, 2)
                    StrAux.Append("/")
                    StrAux.Append(sDat, 0, 4)
                    If Me.DatesAsDateType Then
                        Dim dataConvertida As Date
                        ' TryParse uses the current culture, so the day-first text is read as
                        ' intended only where that culture puts the day first. A failed parse
                        ' gives Date.MinValue.
                        If Date.TryParse(StrAux.ToString, dataConvertida) Then
                            Return dataConvertida
                        Else
                            Return Date.MinValue
                        End If

                    Else
                        Return StrAux.ToString()
                    End If


                Else 'data em branco
                    If Me.DatesAsDateType Then
                        Return Date.MinValue
                    Else
                        Return ""
                    End If

                End If

            Case TBtrieveFieldType.TBtrieveDate
                ' Btrieve date: byte 0 is the day, byte 1 the month, and bytes 2 and 3 the year,
                ' low byte first (year = byte2 + byte3 * 256). Returned as text, never as Date.
                Return Buffer(OffSet).ToString("00") & "/" _
                        & Buffer(OffSet + 1).ToString("00") & "/" _
                        & CType(Buffer(OffSet + 2) + (Buffer(OffSet + 3) * 256), Int16).ToString()

            Case TBtrieveFieldType.TBtrieveTime
                ' Btrieve time: byte 3 hours, byte 2 minutes, byte 1 seconds. Byte 0 is not read.
                Return Buffer(OffSet + 3).ToString("00") & ":" _
                         & Buffer(OffSet + 2).ToString("00") & ":" _
                         & Buffer(OffSet + 1).ToString("00")


            Case TBtrieveFieldType.TSingle
                Call CopyMemByteArray(VSingle, Buffer(OffSet), 4)
                Return VSingle

            Case TBtrieveFieldType.TDouble
                Call CopyMemByteArray(VDouble, Buffer(OffSet), 8)
                Return VDouble

            ' Day count: the value minus 2, added to the start date in the code. A stored 2 gives
            ' the start date itself, and 3 the day after. Returned as short-date text in the
            ' current culture; the encoder adds the same 2 back.
            Case TBtrieveFieldType.TDoubleDate
                CopyMemByteArray(VDouble, Buffer(OffSet), 8)
                Dim StartDate As Date = New Date(1900, 1, 1)
                Dim resp As String = StartDate.AddDays(VDouble - 2).ToShortDateString
                Return resp
            Case Else
                Return Nothing
        End Select
    End Function


#End Region

#Region "BEGIN RANGE"

    ''' <summary>
    ''' Replaces all bounds with one inclusive [VMin, VMax] on KeyField, but only when KeyField
    ''' alone matches an index or begins one. Otherwise it leaves ranges off and the list empty.
    ''' </summary>
    Public Sub SetRange(ByVal KeyField As String, ByVal VMin As Object, ByVal VMax As Object) Implements IBtrvTable.SetRange
        RangeField.Clear()
        RangeMin = False
        RangeMax = False
        If Me.IsKey(KeyField) Then
            RangeMin = True
            RangeMax = True
            RangeField.Add(New TRange With {.FieldIndex = Me.TableDef.Fields.GetIndex(KeyField), .FieldName = KeyField.ToUpper, .MinValue = VMin, .MaxValue = VMax, .MaxInclusive = True, .MinInclusive = True})

        End If
    End Sub


    ''' <summary>
    ''' Turns on lower bounds and sets or updates this field's minimum. A new entry has no maximum
    ''' and MaxInclusive True. The RangeMax flag still applies to it if another call set that flag.
    ''' </summary>
    Public Sub SetMinRange(ByVal KeyField As String, ByVal VMin As Object, Optional ByVal Inclusive As Boolean = True) Implements IBtrvTable.SetMinRange
        If Me.IsKey(KeyField) Then
            RangeMin = True
            Dim found As Boolean = False
            Dim i As Integer
            For i = 0 To RangeField.Count - 1
                ' On a match the loop exits with i on that entry; otherwise i ends at Count and
                ' only the add branch runs.
                If KeyField.ToUpper = RangeField(i).FieldName Then
                    found = True
                    Exit For
                End If
            Next
            If Not found Then
                RangeField.Add(New TRange With {.FieldIndex = Me.TableDef.Fields.GetIndex(KeyField), .FieldName = KeyField.ToUpper, .MinValue = VMin, .MaxInclusive = True, .MinInclusive = Inclusive})
            Else
                RangeField(i).MinValue = VMin
                RangeField(i).MinInclusive = Inclusive
            End If


        End If
    End Sub

    ''' <summary>
    ''' Mirror of SetMinRange for the upper bound. A new entry has no minimum and MinInclusive True.
    ''' </summary>
    Public Sub SetMaxRange(ByVal KeyField As String, ByVal VMax As Object, Optional ByVal Inclusive As Boolean = True) Implements IBtrvTable.SetMaxRange

        If Me.IsKey(KeyField) Then
            RangeMax = True
            Dim found As Boolean = False
            Dim i As Integer
            For i = 0 To RangeField.Count - 1
                If KeyField.ToUpper = RangeField(i).FieldName Then
                    found = True
                    Exit For
                End If
            Next
            If Not found Then
                RangeField.Add(New TRange With {.FieldIndex = Me.TableDef.Fields.GetIndex(KeyField), .FieldName = KeyField.ToUpper, .MaxValue = VMax, .MaxInclusive = Inclusive, .MinInclusive = True})
            Else
                RangeField(i).MaxValue = VMax
                RangeField(i).MaxInclusive = Inclusive
            End If


        End If
    End Sub

    ''' <summary>
    ''' Sets lower bounds for several fields at once, pairing VetField(i) with VetValues(i);
    ''' VetValues needs at least as many entries. No key check is made, empty names are skipped, and
    ''' new entries leave MaxInclusive False.
    ''' </summary>
    Public Sub SetMinRangeCompositeKey(ByVal VetField() As String, ByVal VetValues() As Object, ByVal Inclusive As Boolean)
        RangeMin = True
        Dim j As Integer
        For i As Integer = 0 To VetField.Length - 1
            Dim found As Boolean = False
            If VetField(i) <> "" Then
                For j = 0 To RangeField.Count - 1
                    If VetField(i).ToUpper = RangeField(j).FieldName Then
                        found = True
                        Exit For
                    End If
                Next
                If Not found Then
                    RangeField.Add(New TRange With {.FieldIndex = Me.TableDef.Fields.GetIndex(VetField(i)), .FieldName = VetField(i).ToUpper, .MinValue = VetValues(i), .MinInclusive = Inclusive})
                Else
                    RangeField(j).MinValue = VetValues(i)
                    RangeField(j).MinInclusive = Inclusive
                End If
            End If

        Next
    End Sub
    Public Sub SetMinRangeCompositeKey(ByVal Fields As String, ByVal Inclusive As Boolean, ByVal ParamArray Values() As Object)
        Dim vet() As String
        ' Split on commas without trimming, so "A, B" yields " B" as the second name.
        vet = Fields.Split(","c)
        SetMinRangeCompositeKey(vet, Values, Inclusive)
    End Sub


    ''' <summary>
    ''' Mirror of the composite minimum for upper bounds. New entries leave MinInclusive False.
    ''' </summary>
    Public Sub SetMaxRangeCompositeKey(ByVal VetFields() As String, ByVal VetValues() As Object, ByVal Inclusive As Boolean)
        RangeMax = True
        Dim j As Integer
        For i As Integer = 0 To VetFields.Length - 1
            Dim found As Boolean = False
            If VetFields(i) <> "" Then
                For j = 0 To RangeField.Count - 1
                    If VetFields(i).ToUpper = RangeField(j).FieldName Then
                        found = True
                        Exit For
                    End If
                Next
                If Not found Then
                    RangeField.Add(New TRange With {.FieldIndex = Me.TableDef.Fields.GetIndex(VetFields(i)), .FieldName = VetFields(i).ToUpper, .MaxValue = VetValues(i), .MaxInclusive = Inclusive})
                Else
                    RangeField(j).MaxValue = VetValues(i)
                    RangeField(j).MaxInclusive = Inclusive
                End If
            End If

        Next
    End Sub
    Public Sub SetMaxRangeCompositeKey(ByVal Fields As String, ByVal Inclusive As Boolean, ByVal ParamArray Values() As Object)
        Dim vet() As String
        vet = Fields.Split(","c)
        SetMaxRangeCompositeKey(vet, Values, Inclusive)
    End Sub

    Public Sub SetRangeOn()

    End Sub

    ''' <summary>
    ''' Turns off both bound kinds and drops every entry, so CheckRange returns True again.
    ''' </summary>
    Public Sub SetRangeOff()
        RangeMin = False
        RangeMax = False
        RangeField.Clear()
    End Sub
#End Region

#Region "FRIEND"

#End Region

#Region "FUNCTIONS PRIVATE"

    ''' <summary>
    ''' Recebe valores do Data Buffer
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RetrieveValues()
        ' Decodes every field into Row, which Open must have sized, and marks the row unchanged.
        For i As Integer = 0 To TableDef.Fields.Count - 1
            Row(i) = GetBtrieveFieldValue(i)
        Next
        mvarDataChanged = False
    End Sub

    ''' <summary>
    ''' Atualizar a Row em Data Buffer
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdateValues()
        'NOTE: Ainda não estou preocupado com mvarDataChanged
        'We should instead check whether mvarDataChanged before assigning
        For i As Integer = 0 To TableDef.Fields.Count - 1
            ' Encodes each Row entry into Buffer at its field's offset.
            SetBtrieveFieldValue(i, Row(i))
        Next
    End Sub

    ''' <summary>
    ''' Returns TRUE if KeyField is inside [RangeMin...RangeMax]
    ''' </summary>
    ''' <returns></returns>
    Private Function CheckRange() As Boolean
        ' Tests each entry against the field as decoded from Buffer, not from Row, with late-bound
        ' Object comparisons, and stops at the first failure. Both flags apply to every entry.
        ' Text fields compare as text, so "10" is less than "9". An empty list returns True.
        Dim Res As Boolean = True
        For Each it As TRange In RangeField
            Dim Value = GetBtrieveFieldValue(it.FieldIndex)
            If RangeMin Then
                If it.MinInclusive Then
                    Res = (Value >= it.MinValue)
                Else
                    Res = (Value > it.MinValue)
                End If
            End If

            If Res AndAlso RangeMax Then
                If it.MaxInclusive Then
                    Res = (Value <= it.MaxValue)
                Else
                    Res = (Value < it.MaxValue)
                End If
            End If
            If Not Res Then Exit For
        Next

        Return Res

    End Function
    ''' <summary>
    ''' Copia Values para a Kay Buffer
    ''' </summary>
    ''' <param name="Values">Valores separados por campo</param>
    ''' <returns>Comprimento da KeyBuffer</returns>
    ''' <remarks></remarks>
    Private Function CopyValuesToKeyBuffer(ByVal Values() As Object) As Integer
        ' Builds the key for the current index in two passes and returns the full key length.
        Dim VKeyBufferLength As Integer
        Dim auxlen As Integer
        Dim i As Integer
        Dim j As Integer

        Dim VField As BtrieveField

        VKeyBufferLength = 0 ' KEY Buffer pre-cleanup
        ' First pass: fills every key part with spaces (string and reverse date) or zeros (other
        ' types) and adds up the part sizes. This fill is what remains in parts the caller gives
        ' no value for.
        For j = 0 To CType(Me.TableDef.Indexes(Me.mvarIndexPosition), BtrieveIndex).Fields.Length - 1
            VField = TableDef.Fields(CType(Me.Indexes(Me.mvarIndexPosition), BtrieveIndex).Fields(j))
            For i = VKeyBufferLength To VKeyBufferLength + VField.Size - 1
                If VField.BtrieveType = TBtrieveFieldType.TString OrElse VField.BtrieveType = TBtrieveFieldType.TReverseDate Then
                    KeyBuffer(i) = 32
                Else
                    KeyBuffer(i) = 0
                End If

            Next
            VKeyBufferLength += VField.Size
        Next

        auxlen = VKeyBufferLength
        VKeyBufferLength = 0
        ' Second pass: writes the given values one after another without padding, so shorter text
        ' keeps the spaces from the first pass. For an index (NOME: string, 10; COD: Int32, 4),
        ' the value "ANA" gives bytes 0-2 "ANA", 3-9 spaces, 10-13 zeros, and a length of 14.
        For j = 0 To Values.Length - 1
            VField = TableDef.Fields(CType(Me.Indexes(Me.mvarIndexPosition), BtrieveIndex).Fields(j))
            CopyFieldToBuffer(KeyBuffer, Values(j), VKeyBufferLength, VField.Size, VField.BtrieveType, False)
            VKeyBufferLength = VKeyBufferLength + VField.Size
        Next
        Return auxlen
    End Function


#End Region

    ''' <summary>
    ''' Disposing only closes the file through Close.
    ''' </summary>
    Public Sub Dispose() Implements System.IDisposable.Dispose, IBtrvTable.Dispose
        Me.Close()
    End Sub

    ''' <summary>
    ''' Sequential layout with Pack:=1, so the fields sit at consecutive byte offsets: RecordSize 0,
    ''' PageSize 2, NIndexes 4, NRecords 6, Flags 10. These are the offsets Open reads from the stat
    ''' buffer.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure TFileInfo
        Public RecordSize As Short
        Public PageSize As Short
        Public NIndexes As Short
        Public NRecords As Integer
        Public Flags As Short
        Public Reserved As Short
        Public UnUsedPages As Short
        Public Keys() As TKeyInfo
        Public Sub New(ByVal NumberOfKeys As Short)
            ' Keys gets NumberOfKeys + 1 elements, because ReDim takes the upper bound.
            ReDim Keys(NumberOfKeys)
        End Sub
    End Structure

    ''' <summary>
    ''' Also packed to byte boundaries, so each field follows the previous one with no padding.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure TKeyInfo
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

    ''' <summary>
    ''' One field's bounds. MinValue or MaxValue stays Nothing when only the other side was set.
    ''' </summary>
    Public Class TRange
        Public FieldName As String
        Public FieldIndex As Integer
        Public MinValue As Object
        Public MaxValue As Object
        Public MinInclusive As Boolean
        Public MaxInclusive As Boolean
    End Class

    ''' <summary>
    ''' RtlMoveMemory overloads. Passing an array element ByRef hands over the address of that byte,
    ''' and exactly n bytes are copied with no bounds check, so the offset plus n must stay inside
    ''' the array.
    ''' </summary>
    Private Declare Sub CopyMemByteArray Lib "kernel32" Alias "RtlMoveMemory" (ByRef bytDestination As Single, _
        ByRef bytSource As Byte, ByVal ByValintNumberOfBytes As Integer)

    Private Declare Sub CopyMemByteArray Lib "kernel32" Alias "RtlMoveMemory" (ByRef bytDestination As Integer, _
        ByRef bytSource As Byte, ByVal ByValintNumberOfBytes As Integer)

    Private Declare Sub CopyMemByteArray Lib "kernel32" Alias "RtlMoveMemory" (ByRef bytDestination As Double, _
        ByRef bytSource As Byte, ByVal ByValintNumberOfBytes As Integer)

    Private Declare Sub CopyMemByteArray Lib "kernel32" Alias "RtlMoveMemory" (ByRef bytDestination As Byte, _
        ByRef bytSource As Single, ByVal ByValintNumberOfBytes As Integer)

    Private Declare Sub CopyMemByteArray Lib "kernel32" Alias "RtlMoveMemory" (ByRef bytDestination As Byte, _
        ByRef bytSource As Double, ByVal ByValintNumberOfBytes As Integer)

    Private Declare Sub CopyMemByteArray Lib "kernel32" Alias "RtlMoveMemory" (ByRef bytDestination As Byte, _
        ByRef bytSource As Integer, ByVal ByValintNumberOfBytes As Integer)

    Private Declare Sub CopyMemByteArray Lib "kernel32" Alias "RtlMoveMemory" (ByRef bytDestination As Byte, _
        ByRef bytSource As Short, ByVal ByValintNumberOfBytes As Integer)

    Private Declare Sub CopyMemByteArray Lib "kernel32" Alias "RtlMoveMemory" (ByRef bytDestination As Short, _
        ByRef bytSource As Byte, ByVal ByValintNumberOfBytes As Integer)


    ''' <summary>
    ''' Shared by every instance: True decodes reverse dates as Date, False as "dd/mm/yyyy" text.
    ''' </summary>
    Public Shared DatesAsDateType As Boolean = True


#Region "Constructors"
    ''' <summary>
    ''' Stores the file name used when Open receives "". A given TableDef replaces the one otherwise
    ''' created empty on first use.
    ''' </summary>
    Public Sub New(ByVal FileName As String, Optional ByVal TableDef As BtrvTableDef = Nothing)
        Me.New()
        mvarFileName = FileName
        If Not TableDef Is Nothing Then mvarTableDef = TableDef
    End Sub

#End Region
    Public Function GetString(ByVal FieldIndex As Integer) As String
        ' Reads straight from Buffer, so it shows the last record read even after FieldValue
        ' changes, and always uses the declared field size.
        Return System.Text.Encoding.Default.GetString(Buffer, TableDef.Fields(FieldIndex).OffSet, TableDef.Fields(FieldIndex).Size).TrimEnd()
    End Function

    Public Function GetInt16(ByVal FieldIndex As Integer) As Int16
        Dim offs As Integer
        offs = TableDef.Fields(FieldIndex).OffSet
        ' BitConverter reads in the machine's byte order, the same order CopyFieldToBuffer writes.
        Return System.BitConverter.ToInt16(Buffer, offs)
    End Function

    Public Function GetInt32(ByVal FieldIndex As Integer) As Int32
        Dim offs As Integer
        offs = TableDef.Fields(FieldIndex).OffSet
        Return System.BitConverter.ToInt32(Buffer, offs)
    End Function
    Private Sub SetKeyBuffer(ByVal Value As Object)

    End Sub

#Region "BtrieveFields"

    ''' <summary>
    ''' Encodes Row(FieldIndex) into Buffer at the field's offset and size.
    ''' </summary>
    Private Sub SetBtrieveFieldValue(ByVal FieldIndex As Integer, ByVal Value As Object)
        Dim VField As BtrieveField = TableDef.Fields(FieldIndex)
        CopyFieldToBuffer(Buffer, Row(FieldIndex), VField.OffSet, VField.Size, VField.BtrieveType)
    End Sub

#End Region


    ''' <summary>
    ''' Writes one value into Buf at Offset in the layout GetBtrieveFieldValue reads back. It
    ''' converts from Object late-bound and uses the class scratch fields. FillEmptySpace False
    ''' leaves bytes after shorter text as they were.
    ''' </summary>
    Private Sub CopyFieldToBuffer(ByRef Buf() As Byte, ByVal Value As Object, ByVal Offset As Integer, ByVal FieldSize As Integer, ByVal FieldType As TBtrieveFieldType, Optional ByVal FillEmptySpace As Boolean = True)
        Dim VChar() As Char
        Dim VDateTime() As Char
        Dim VDateText As String
        Dim VBDate As Short
        Dim VBTime As Byte
        Dim VTimeText As String
        Select Case FieldType

            Case TBtrieveFieldType.TInt32 ' Int32 (4 Bytes move)
                ' Implicit conversion from Object; a value that cannot become an Int32 throws.
                VInt32 = Value
                Call CopyMemByteArray(Buf(Offset), VInt32, 4)

            Case TBtrieveFieldType.TInt16 ' Integer Int16 (2 Bytes move)
                VInt16 = Value
                Call CopyMemByteArray(Buf(Offset), VInt16, 2)

            Case TBtrieveFieldType.TByte ' Char (1 Byte move)
                Buf(Offset) = Value

            Case TBtrieveFieldType.TString, TBtrieveFieldType.TNote ' String (use FieldLen)
                ' One byte per character: Convert.ToByte throws for any character code above 255.
                VChar = Value.ToString.ToCharArray
                For i = 0 To VChar.Length - 1
                    Buf(i + Offset) = Convert.ToByte(VChar(i))
                Next
                ' With padding on, the bytes after the text are set to 32 (space).
                If FillEmptySpace Then
                    For i = Offset + (VChar.Length) To Offset + (VChar.Length) + (FieldSize - (VChar.Length))
                        Buf(i) = 32
                    Next
                End If

            Case TBtrieveFieldType.TReverseDate
                ' Expects "dd/mm/yyyy" text of 10 characters and stores it in "yyyymmdd" order.
                ' Anything else writes eight spaces, which reads treat as no date. A Date is
                ' first turned into that text, and Date.MinValue into "".
                If TypeOf Value Is Date Then
                    If CDate(Value) = Date.MinValue Then Value = "" Else Value = CDate(Value).ToString("dd/MM/yyyy", Globalization.CultureInfo.InvariantCulture)
                End If
                ' "dd/mm/yyyy" is stored as "yyyymmdd": characters 6-9 (year) go to bytes 0-3,
                ' characters 3-4 (month) to bytes 4-5, and characters 0-1 (day) to bytes 6-7.
                If Value <> "" AndAlso Value.ToString.Length = 10 Then
                    VDateTime = Value.ToString.ToCharArray()
                    Buf(Offset) = Convert.ToByte(VDateTime(6))
                    Buf(Offset + 1) = Convert.ToByte(VDateTime(7))
                    Buf(Offset + 2) = Convert.ToByte(VDateTime(8))
                    Buf(Offset + 3) = Convert.ToByte(VDateTime(9))
                    Buf(Offset + 4) = Convert.ToByte(VDateTime(3))
                    Buf(Offset + 5) = Convert.ToByte(VDateTime(4))
                    Buf(Offset + 6) = Convert.ToByte(VDateTime(0))
                    Buf(Offset + 7) = Convert.ToByte(VDateTime(1))

                Else
                    For i = 0 To 7
                        Buf(Offset + i) = 32
                    Next

                End If

            ' Expects "dd/mm/yyyy" text. Day and month go to bytes 0 and 1, and the year is split
            ' with its low byte at +2 and high byte at +3. A year of 1234 gives 1234 \ 256 = 4 at
            ' +3 and 1234 Mod 256 = 210 at +2.
            Case TBtrieveFieldType.TBtrieveDate ' Date
                VDateText = Value.ToString
                Buf(Offset) = Convert.ToByte(VDateText.Substring(0, 2))
                Buf(Offset + 1) = Convert.ToByte(VDateText.Substring(3, 2))
                VBDate = Convert.ToInt16(VDateText.Substring(6, 4))
                VBTime = VBDate \ 256
                Buf(Offset + 3) = VBTime
                VBTime = VBDate Mod 256
                Buf(Offset + 2) = VBTime


            ' Expects "hh:mm:ss" text. Byte 0 is zeroed, then seconds, minutes and hours go to
            ' bytes 1, 2 and 3.
            Case TBtrieveFieldType.TBtrieveTime ' Time
                VTimeText = Value.ToString
                Buf(Offset) = 0
                Buf(Offset + 1) = Convert.ToByte(VTimeText.Substring(6, 2))
                Buf(Offset + 2) = Convert.ToByte(VTimeText.Substring(3, 2))
                Buf(Offset + 3) = Convert.ToByte(VTimeText.Substring(0, 2))


            Case TBtrieveFieldType.TSingle ' Single (4 bytes move)
                VSingle = Value
                Call CopyMemByteArray(Buf(Offset), VSingle, 4)

            Case TBtrieveFieldType.TDouble ' Float (8 bytes move)
                VDouble = Value
                Call CopyMemByteArray(Buf(Offset), VDouble, 8)

            Case TBtrieveFieldType.TDoubleDate ' Float (8 bytes move)
                ' Blank or underscore-only text stores 0, as does unparseable text. Otherwise the
                ' value is the whole days since the start date plus 2, the mirror of the decoder's
                ' minus 2. The parse uses the current culture.
                If Value = "" Or Value = "__/__/____" Then
                    VDouble = CDbl(0)
                ElseIf Date.TryParse(Value, VDate) = True Then
                    VDouble = VDate.Subtract(New Date(1900, 1, 1)).Days + 2
                Else
                    VDouble = CDbl(0)
                End If
                Call CopyMemByteArray(Buf(Offset), VDouble, 8)
        End Select


    End Sub


End Class
