' Stand-in tool for the Btrieve engine's file creation (the clinic's files were made by the engine's
' own tools): writes an empty table file for a PribeVio BtrvTableDef through BTRCALL Create (op 14)
' of the engine stand-in in stubs/btrieve, with the standard Btrieve file-specification buffer.
Imports PribeVio

Public Module BtrvFiles

  Private Const B_CREATE As Short = 14

  ''' <summary>
  ''' Creates (or replaces) Path as an empty table with TableDef's record layout and indexes. Keys
  ''' allow duplicates unless listed in UniqueKeys or holding a field flagged unique (Flags 4, key in
  ''' Chave). A last field of type TNote makes the file variable-length, its offset being the fixed
  ''' part. Returns the Btrieve status, 0 on success.
  ''' </summary>
  Public Function CreateTable(ByVal Path As String, ByVal TableDef As BtrvTableDef, ByVal ParamArray UniqueKeys() As Integer) As Integer
    Dim Fields As FieldCollection = TableDef.Fields
    Dim RecordLength As Integer = 0
    Dim Variable As Boolean = Fields.Count > 0 AndAlso Fields(Fields.Count - 1).BtrieveType = TBtrieveFieldType.TNote
    For i As Integer = 0 To Fields.Count - 1
      RecordLength = Math.Max(RecordLength, Fields(i).OffSet + Fields(i).Size)
    Next
    If Variable Then RecordLength = Fields(Fields.Count - 1).OffSet

    Dim Indexes As New List(Of BtrieveIndex)(TableDef.Indexes.Cast(Of BtrieveIndex)())
    Indexes.Sort(Function(a, b) a.KeyNumber.CompareTo(b.KeyNumber))
    Dim Segments As New List(Of Byte())
    For Each Index As BtrieveIndex In Indexes
      Dim Unique As Boolean = Array.IndexOf(UniqueKeys, Index.KeyNumber) >= 0
      For i As Integer = 0 To Fields.Count - 1
        If (Fields(i).Flags And enumFlagsCampoTableDef.eTipoCampoChaveUnica) <> 0 AndAlso Fields(i).Chave = Index.KeyNumber Then Unique = True
      Next
      ' BtrieveIndex keeps its field names Friend; the tool reads them as the engine's tools read a definition.
      Dim AllNames() As String = CType(GetType(BtrieveIndex).GetField("Fields", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Index), String())
      Dim Names() As String = AllNames.Where(Function(n) n <> "").ToArray()
      For s As Integer = 0 To Names.Length - 1
        Dim Field As BtrieveField = Fields(Names(s))
        Dim Flags As Integer = &H100 Or &H2                       ' extended type, modifiable
        If Not Unique Then Flags = Flags Or &H1                   ' duplicates
        If s < Names.Length - 1 Then Flags = Flags Or &H10        ' segmented: more segments follow
        Dim Spec(15) As Byte
        PutShort(Spec, 0, Field.OffSet + 1)
        PutShort(Spec, 2, Field.Size)
        PutShort(Spec, 4, Flags)
        Spec(10) = If((Field.Flags And enumFlagsCampoTableDef.eTipoCampoAutoIncremento) <> 0, CByte(15), ExtendedType(Field.BtrieveType)) ' 15 autoincrement
        Spec(14) = CByte(Index.KeyNumber)
        Segments.Add(Spec)
      Next
    Next

    Dim Buffer(16 + 16 * Segments.Count - 1) As Byte
    PutShort(Buffer, 0, RecordLength)
    PutShort(Buffer, 2, 4096)
    PutShort(Buffer, 4, Indexes.Count)
    PutShort(Buffer, 10, If(Variable, 1, 0) Or &H400)              ' variable length; key numbers given
    For s As Integer = 0 To Segments.Count - 1
      Array.Copy(Segments(s), 0, Buffer, 16 + 16 * s, 16)
    Next
    Dim PosBlock(127) As Byte
    Dim Length As Short = CShort(Buffer.Length)
    Return BtrvTable.BtrCall(B_CREATE, PosBlock, Buffer, Length, Path, CShort(Path.Length), BtrvTable.eOpenMode.Normal)
  End Function

  Private Function ExtendedType(ByVal Type As TBtrieveFieldType) As Byte
    Select Case Type
      Case TBtrieveFieldType.TInt16, TBtrieveFieldType.TInt32
        Return 1
      Case TBtrieveFieldType.TSingle, TBtrieveFieldType.TDouble, TBtrieveFieldType.TDoubleDate
        Return 2
      Case TBtrieveFieldType.TBtrieveDate
        Return 3
      Case TBtrieveFieldType.TBtrieveTime
        Return 4
      Case TBtrieveFieldType.TByte
        Return 14
      Case Else
        Return 0
    End Select
  End Function

  Private Sub PutShort(ByVal Buffer() As Byte, ByVal Offset As Integer, ByVal Value As Integer)
    Buffer(Offset) = CByte(Value And &HFF)
    Buffer(Offset + 1) = CByte((Value >> 8) And &HFF)
  End Sub

End Module
