''' <summary>
''' Provides an in-memory table that imitates a record-file cursor interface on top of a DataTable,
''' along with field and index definition types, a small expression evaluator and a name-keyed field
''' collection. The memory table uses a DataView as its cursor source. ReadTextFile or AddRow fill
''' the rows, and AddIndex records key layouts matched against existing columns. Setting IndexNumber
''' re-sorts the view, Seek and SetRangeOn replace it with filtered views, and the Move methods walk
''' RowIndex through whichever view is current. Because field access reads the current view row,
''' Open must run before any navigation. BtrvTableDef collects field layouts into a FieldCollection
''' and index definitions as BtrieveIndex objects, storing names in uppercase.
''' </summary>
Friend Class BtrieveField
    Public Name As String
    ''' <summary>
    ''' Keeps the name exactly as passed to AddField, while Name holds the uppercase form used as
    ''' the collection key.
    ''' </summary>
    Public Caption As String
    Public Size As Integer
    Public Type As System.Type
    ''' <summary>
    ''' Set from the CLR type or given directly, depending on which BtrvTableDef.AddField overload
    ''' built the field.
    ''' </summary>
    Public BtrieveType As TBtrieveFieldType
    Public OffSet As Integer
    ''' <summary>
    ''' Position of this field in its FieldCollection, assigned by FieldCollection.Add.
    ''' </summary>
    Public Index As Integer
    ''' <summary>
    ''' Starts equal to Size; BtrvTableDef.AddField overrides it to 10 for the date field types.
    ''' </summary>
    Public SizeDisplay As Integer
End Class

''' <summary>
''' Holds one index definition as an uppercase name plus an ordered list of uppercase field names.
''' </summary>
Friend Class BtrieveIndex
    Private Name As String
    Public Property KeyNumber() As Integer
    Friend Fields() As String

    ''' <summary>
    ''' Uppercases the elements of the passed array in place and then keeps that same array, so the
    ''' caller's array is changed too; KeyNumber is -1 when not given.
    ''' </summary>
    Public Sub New(ByVal IndexName As String, ByRef ListFields() As String, Optional ByVal KeyNumber As Short = -1)
        Name = IndexName.ToUpper()
        _KeyNumber = KeyNumber
        For ncount As Integer = 0 To ListFields.Length - 1
            ListFields(ncount) = ListFields(ncount).ToUpper()
        Next
        Me.Fields = ListFields
    End Sub
End Class

''' <summary>
''' DataTable subclass that answers the cursor-style table interface from memory, with every
''' navigation and field call going through the current View and RowIndex.
''' </summary>
Public Class CALROLIAMemoryTable
    Inherits System.Data.DataTable
    Implements IBtrvTable

    Private mvarEOF As Boolean = False
    Private mvarIsOpen As Boolean = False
    Private mvarKeyNumber As Integer = 0
    Private OnDemandFileName As String
    Private OnDemandColumnNames As String
    Private OnDemandSeparator As String
    ''' <summary>
    ''' True while a text file load is deferred until the next Open.
    ''' </summary>
    Private OnDemandLoaded As Boolean = False
    Private FileAutomaticReload As Boolean = False
    ''' <summary>
    ''' Stays Nothing until Open assigns DefaultView; IndexNumber, Seek, SetRangeOn and SetRangeOff
    ''' later swap in other views.
    ''' </summary>
    Private View As System.Data.DataView
    ''' <summary>
    ''' Holds a filter expression built by SetMinRangeCompositeKey that only takes effect when
    ''' SetRangeOn applies it.
    ''' </summary>
    Private RangeMin As String
    Private RangeMax As String
    Private Range As Boolean = False
    Private ListaIndices As List(Of Indice)       'uma lista de indices. Estes indices sao usados para recuperar qual o Key Number utilizado pelo programa para realizar as buscas
    ''' <summary>
    ''' Position inside View rather than inside Rows; -1 means there is no current row.
    ''' </summary>
    Public Property RowIndex() As Integer
    ''' <summary>
    ''' Field names are matched to columns without regard to case, and a name with no matching
    ''' column is dropped silently, so the columns must exist first, for example after ReadTextFile.
    ''' For instance, with columns Code and Name, calling AddIndex("k", 0, "code", "x") stores a
    ''' single field, CODE.
    ''' </summary>
    Public Sub AddIndex(ByVal IndexName As String, ByVal IndexNumber As Integer, ByVal ParamArray FieldList() As String) 'adiciona um indice a CALROLIAMemoryTable
        If ListaIndices Is Nothing Then ListaIndices = New List(Of Indice)
        Dim strCampo As IndexField
        Dim n As New Indice
        n.Nome = IndexName
        n.IndexNumber = IndexNumber
        For ncampos As Integer = 0 To FieldList.Length - 1
            Dim Achei As Boolean = False
            For i As Integer = 0 To Me.Columns.Count - 1
                If FieldList(ncampos).ToUpper = Me.Columns(i).ColumnName.ToUpper Then
                    Achei = True
                    strCampo = New IndexField
                    strCampo.FieldName = Me.Columns(i).ColumnName.ToUpper
                    strCampo.FieldType = Columns(i).DataType
                    ' Fields stays Nothing when no name matches a column.
                    If n.Fields Is Nothing Then n.Fields = New List(Of IndexField)
                    n.Fields.Add(strCampo)
                    Exit For
                End If
            Next
        Next
        ListaIndices.Add(n)
    End Sub

    ''' <summary>
    ''' Adds a row in which only the given column is set; every other column keeps its default.
    ''' </summary>
    Public Sub AddRow(ByVal FieldName As String, ByVal FieldValue As Object) 'Adiciona uma linha a CALROLIAMemoryTable
        Dim lrow As DataRow = NewRow()
        lrow.Item(FieldName) = FieldValue
        Rows.Add(lrow)
    End Sub
    Public Sub AddRow(ByVal FieldIndex As Integer, ByVal FieldValue As Object) 'Adiciona uma linha a CALROLIAMemoryTable
        Dim lrow As DataRow = NewRow()
        lrow.Item(FieldIndex) = FieldValue
        Rows.Add(lrow)
    End Sub
    Public ReadOnly Property IsIndexed() As Boolean
        Get
            ' Becomes True as soon as a single AddIndex call has run.
            Return Not ListaIndices Is Nothing
        End Get
    End Property
    Public Property FileName() As String Implements IBtrvTable.FileName
    Public Sub Close() Implements IBtrvTable.Close
        mvarIsOpen = False
    End Sub

    ''' <summary>
    ''' Ends the cursor state through Close before handing off to the base disposal.
    ''' </summary>
    Public Overloads Sub Dispose() Implements IBtrvTable.Dispose
        Close()
        Clear()
        MyBase.Dispose()
    End Sub

    Public Property EOF() As Boolean Implements IBtrvTable.EOF
        Get
            EOF = mvarEOF
        End Get
        Set(ByVal value As Boolean)
            mvarEOF = value
        End Set
    End Property

    ''' <summary>
    ''' Returns -1 when no column has that name.
    ''' </summary>
    Public ReadOnly Property FieldIndex(ByVal Name As String) As Integer Implements IBtrvTable.FieldIndex
        Get
            Return Me.Columns.IndexOf(Name)
        End Get
    End Property

    Public ReadOnly Property FieldName(ByVal Index As Integer) As String Implements IBtrvTable.FieldName
        Get
            Return Me.Columns(Index).ColumnName
        End Get
    End Property

    Public ReadOnly Property FieldType(ByVal Index As Integer) As Type Implements IBtrvTable.FieldType
        Get
            Return Me.Columns(Index).DataType
        End Get
    End Property

    Public ReadOnly Property FieldType(ByVal FieldName As String) As Type Implements IBtrvTable.FieldType
        Get
            Return Me.Columns(FieldName).DataType
        End Get
    End Property

    ''' <summary>
    ''' Maps the column's CLR type to a record field type; any type not in the list, such as
    ''' DateTime, is reported as TString.
    ''' </summary>
    Public ReadOnly Property FieldBtrieveType(ByVal Index As Integer) As TBtrieveFieldType Implements IBtrvTable.FieldBtrieveType
        Get
            Select Case Me.Columns(Index).DataType.FullName
                Case "System.String"
                    Return TBtrieveFieldType.TString
                Case "System.Int32"
                    Return TBtrieveFieldType.TInt32
                Case "System.Int16"
                    Return TBtrieveFieldType.TInt16
                Case "System.Byte"
                    Return TBtrieveFieldType.TByte
                Case "System.Single"
                    Return TBtrieveFieldType.TSingle
                Case "System.Double"
                    Return TBtrieveFieldType.TDouble
                Case Else
                    Return TBtrieveFieldType.TString
            End Select
        End Get
    End Property

    Public ReadOnly Property FieldBtrieveType(ByVal FieldName As String) As TBtrieveFieldType Implements IBtrvTable.FieldBtrieveType
        Get
            Select Case Me.Columns(FieldName).DataType.FullName
                Case "System.String"
                    Return TBtrieveFieldType.TString
                Case "System.Int32"
                    Return TBtrieveFieldType.TInt32
                Case "System.Int16"
                    Return TBtrieveFieldType.TInt16
                Case "System.Byte"
                    Return TBtrieveFieldType.TByte
                Case "System.Single"
                    Return TBtrieveFieldType.TSingle
                Case "System.Double"
                    Return TBtrieveFieldType.TDouble
                Case Else
                    Return TBtrieveFieldType.TString
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Reports DataColumn.MaxLength, which is -1 unless a limit was set on the column.
    ''' </summary>
    Public ReadOnly Property FieldSize(ByVal Index As Integer) As Integer Implements IBtrvTable.FieldSize
        Get
            Return Columns(Index).MaxLength
        End Get
    End Property

    Public ReadOnly Property FieldSize(ByVal FieldName As String) As Integer Implements IBtrvTable.FieldSize
        Get
            Return Columns(FieldName).MaxLength
        End Get
    End Property

    Public ReadOnly Property FieldCount() As Integer Implements IBtrvTable.FieldCount
        Get
            Return Columns.Count
        End Get
    End Property

    ''' <summary>
    ''' Returns an empty string when there is no current row instead of reading the view.
    ''' </summary>
    Public Property FieldValue(ByVal FieldName As String) As Object Implements IBtrvTable.FieldValue
        Get
            If RowIndex <> -1 Then
                Return Me.View.Item(RowIndex)(FieldName)
            Else
                Return ""
            End If
        End Get
        Set(ByVal value As Object)
            ' Writes go into the DataRowView at RowIndex, so they change the underlying table row
            ' directly.
            Me.View.Item(RowIndex)(FieldName) = value
        End Set
    End Property

    Public Property FieldValue(ByVal FieldIndex As Integer) As Object Implements IBtrvTable.FieldValue
        Get
            If RowIndex <> -1 Then
                Return Me.View.Item(RowIndex)(FieldIndex)
            Else
                Return ""
            End If
        End Get
        Set(ByVal value As Object)
            Me.View.Item(RowIndex)(FieldIndex) = value
        End Set
    End Property

    ''' <summary>
    ''' Copies the current row's values by column position, so pRow must hold at least FieldCount
    ''' elements.
    ''' </summary>
    Public Sub GetFieldValues(ByVal pRow() As Object) Implements IBtrvTable.GetFieldValues
        For ncolumn As Integer = 0 To Columns.Count - 1
            pRow(ncolumn) = Me.View.Item(RowIndex)(ncolumn)
        Next
    End Sub

    Public ReadOnly Property IsField(ByVal FieldName As String) As Boolean Implements IBtrvTable.IsField
        Get
            Return Me.Columns.IndexOf(FieldName) <> -1
        End Get
    End Property

    ''' <summary>
    ''' True when KeyNumber finds an index whose fields equal, or begin with, the given fields.
    ''' </summary>
    Public ReadOnly Property IsKey(ByVal ParamArray FieldName() As String) As Boolean Implements IBtrvTable.IsKey
        Get
            Return KeyNumber(FieldName) <> -1
        End Get
    End Property

    Public Property IsOpen() As Boolean Implements IBtrvTable.IsOpen
        Get
            Return mvarIsOpen
        End Get
        Set(ByVal value As Boolean)

        End Set
    End Property

    ''' <summary>
    ''' The setter rebuilds the view only when the value changes. Because the field starts at 0,
    ''' setting 0 first leaves the unsorted default view in place.
    ''' </summary>
    Public Property IndexNumber() As Short Implements IBtrvTable.IndexNumber
        Get
            Return mvarKeyNumber
        End Get
        Set(ByVal value As Short)
            If mvarKeyNumber <> value Then
                mvarKeyNumber = value
                If ListaIndices Is Nothing Then 'nao temos indices
                    Me.View = DefaultView
                    RowIndex = -1
                    Exit Property
                End If
                ' Selects the index by its position in ListaIndices, not by its stored
                ' IndexNumber.
                Dim myIndice As Indice = ListaIndices(mvarKeyNumber)
                Dim lorder As String = ""
                ' Builds a sort expression from the key fields; for fields CODE and NAME this
                ' gives "[CODE],[NAME]".
                For ncampos As Integer = 0 To myIndice.Fields.Count - 1
                    lorder += "[" + myIndice.Fields(ncampos).FieldName + "]" + IIf(ncampos < myIndice.Fields.Count - 1, ",", "")
                Next
                ' If the sort expression is rejected, the default view is used instead, so
                ' navigation still works without ordering.
                Try
                    Me.View = New DataView(Me, "", lorder, DataViewRowState.CurrentRows)
                Catch ex As Exception
                    Me.View = DefaultView
                End Try
                ' Leaves no current row, so callers need MoveFirst or Seek after changing the key.
                RowIndex = -1
            End If
        End Set
    End Property


    Public Property LastError() As Integer Implements IBtrvTable.LastError
        Get
            LastError = 0
        End Get
        Set(ByVal value As Integer)

        End Set
    End Property

    ''' <summary>
    ''' Concatenates the given field names in uppercase, stopping at the first empty one, and
    ''' compares the result with each index's concatenated field names. An exact match returns at
    ''' once. Otherwise the last index whose names begin with the given ones wins: the fields
    ''' ("code") against an index on CODE,NAME compare "CODE" with "CODENAME" and pick that index.
    ''' </summary>
    Public ReadOnly Property KeyNumber(ByVal ParamArray FieldName() As Object) As Integer Implements IBtrvTable.KeyNumber
        Get
            If ListaIndices Is Nothing OrElse ListaIndices.Count = 0 Then Return -1
            Dim idxretorno As Integer = -1
            Dim strCampolista As String = ""
            For ncampos As Integer = 0 To FieldName.Length - 1
                If FieldName(ncampos) <> "" Then
                    strCampolista += CStr(FieldName(ncampos)).ToUpper()
                Else
                    Exit For
                End If
            Next
            For n As Integer = 0 To ListaIndices.Count - 1
                Dim oIndice As Indice = ListaIndices(n)
                Dim strCampoIndice As String = ""
                For ncampos As Integer = 0 To oIndice.Fields.Count - 1
                    ' Index field names are already stored in uppercase by AddIndex, so no
                    ' conversion is needed here.
                    If oIndice.Fields(ncampos).FieldName = "" Then Exit For
                    strCampoIndice += oIndice.Fields(ncampos).FieldName
                Next
                If strCampolista = strCampoIndice Then
                    Return oIndice.IndexNumber
                ElseIf strCampoIndice.Length > strCampolista.Length Then
                    If strCampolista = strCampoIndice.Substring(0, strCampolista.Length) Then
                        idxretorno = oIndice.IndexNumber
                    End If
                End If
            Next
            If idxretorno <> -1 Then
                Return idxretorno
            Else
                Return -1
            End If
        End Get
    End Property

    Public Sub AddNew() Implements IBtrvTable.AddNew

    End Sub

    Public Function Update() As Integer Implements IBtrvTable.Update

    End Function

    Public Function Insert() As Integer Implements IBtrvTable.Insert

    End Function

    Public Function Delete() As Integer Implements IBtrvTable.Delete

    End Function

    ''' <summary>
    ''' Returns 4 and sets EOF when the current view has no rows; otherwise it moves to the first
    ''' view row and returns 0.
    ''' </summary>
    Public Function MoveFirst() As Integer Implements IBtrvTable.MoveFirst
        If Me.View.Count = 0 Then
            mvarEOF = True
            Return 4
        Else
            mvarEOF = False
            RowIndex = 0
            Return 0
        End If
    End Function

    ''' <summary>
    ''' On reaching the end it leaves RowIndex equal to View.Count, one past the last row, and
    ''' returns 4 with EOF set.
    ''' </summary>
    Public Function MoveNext() As Integer Implements IBtrvTable.MoveNext
        RowIndex += 1
        If RowIndex >= Me.View.Count Then
            mvarEOF = True
            Return 4
        End If
        MoveNext = 0
    End Function

    ''' <summary>
    ''' Returns 4 at the first row without touching EOF.
    ''' </summary>
    Public Function MovePrevious() As Integer Implements IBtrvTable.MovePrevious
        If RowIndex = 0 Then
            Return 4
        Else
            RowIndex -= 1
            MovePrevious = 0
        End If
    End Function

    ''' <summary>
    ''' Both parameters are ignored; Open only completes a pending deferred load and prepares the
    ''' cursor.
    ''' </summary>
    Public Function Open(Optional ByVal pFileName As String = "", Optional ByVal pOpenMode As BtrvTable.eOpenMode = BtrvTable.eOpenMode.Normal) As Integer Implements IBtrvTable.Open
        ' ReadTextFile runs with OnDemandLoad False here, and because OnDemandLoaded is still True
        ' it skips re-adding the columns. The flag is cleared only afterwards.
        If OnDemandLoaded Then
            ReadTextFile(OnDemandFileName, OnDemandColumnNames, OnDemandSeparator, False, FileAutomaticReload)
            OnDemandLoaded = False
        End If
        ' EOF and RowIndex are based on all table rows, even when the current view is filtered.
        If Me.Rows.Count = 0 Then
            mvarEOF = True
        Else
            mvarEOF = False
            RowIndex = 0
        End If
        ' Only the first Open assigns the view, so a sorted or filtered view survives later calls
        ' to Open.
        If View Is Nothing Then 'setamos pela primeira vez View
            View = DefaultView
        End If
        mvarIsOpen = True
        Open = 0
    End Function

    ''' <summary>
    ''' Pairs each value with the field at the same position in the current key, joins the
    ''' conditions with "and", and uses op as the comparison. For a key of CODE (String) and QTY
    ''' (Int32), Seek("=", "O'B", 5) builds "[CODE]='O''B' and [QTY]=5". Returns 0 and places the
    ''' cursor on the first match, or returns 4 and sets RowIndex to -1.
    ''' </summary>
    Public Function Seek(ByVal op As String, ByVal ParamArray Values() As Object) As Integer Implements IBtrvTable.Seek
        If ListaIndices Is Nothing Then 'nao temos indices
            Return 4
        End If
        ' The key is chosen by list position, the same way the IndexNumber setter does it.
        Dim myIndice As Indice = ListaIndices(mvarKeyNumber)
        Dim strFiltro As String = ""
        For ncampo As Integer = 0 To Values.Length - 1
            Dim valor As String
            ' String key values are quoted and any apostrophes are doubled; other values use their
            ' ToString text as written.
            If myIndice.Fields(ncampo).FieldType Is System.Type.GetType("System.String") Then
                valor = "'" + Convert.ToString(Values(ncampo)).Replace("'", "''") + "'"
            Else
                valor = Values(ncampo).ToString
            End If
            strFiltro += "[" + myIndice.Fields(ncampo).FieldName + "]" + op + valor + IIf(ncampo < Values.Length - 1, " and ", "")
        Next
        Try
            ' The new view is filtered but not sorted, so any order set earlier through
            ' IndexNumber no longer applies.
            Me.View = New DataView(Me, strFiltro, "", DataViewRowState.CurrentRows)
            If Not Me.View Is Nothing AndAlso View.Count > 0 Then
                Me.RowIndex = 0
                Return 0
            Else
                Me.RowIndex = -1
                Return 4
            End If
        Catch ex As Exception
            Me.View = DefaultView
            Me.RowIndex = -1
            Return 4
        End Try
    End Function

    ''' <summary>
    ''' Wraps the single field and value as one-element arrays for the composite-key form.
    ''' </summary>
    Public Sub SetMaxRange(ByVal KeyField As String, ByVal VMax As Object, Optional ByVal Inclusive As Boolean = True) Implements IBtrvTable.SetMaxRange
        Me.SetMaxRangeCompositeKey(New String() {KeyField}, New Object() {VMax}, Inclusive)
    End Sub

    Public Sub SetMinRange(ByVal KeyField As String, ByVal VMin As Object, Optional ByVal Inclusive As Boolean = True) Implements IBtrvTable.SetMinRange
        Me.SetMinRangeCompositeKey(New String() {KeyField}, New Object() {VMin}, Inclusive)
    End Sub

    Public Sub SetRange(ByVal KeyField As String, ByVal VMin As Object, ByVal VMax As Object) Implements IBtrvTable.SetRange

    End Sub

    ''' <summary>
    ''' Builds a lower-bound filter using "&gt;=" when Inclusive is set, or "&gt;" otherwise, and
    ''' stores it in RangeMin without applying it. For fields A and B with values 'x' and 3,
    ''' inclusive, this gives "[A]&gt;='x' AND [B]&gt;=3".
    ''' </summary>
    Public Sub SetMinRangeCompositeKey(ByVal VetField As String(), ByVal VetValues() As Object, ByVal Inclusive As Boolean) Implements IBtrvTable.SetMinRangeCompositeKey
        Dim strFiltro As String = ""
        For ncampo As Integer = 0 To VetField.Length - 1
            Dim valor As String
            If VetField(ncampo) <> "" Then
                ' Only actual String values are quoted; the column type is not consulted.
                If TypeOf VetValues(ncampo) Is String Then
                    valor = "'" + CStr(VetValues(ncampo)).Replace("'", "''") + "'"
                Else
                    valor = VetValues(ncampo).ToString
                End If
                strFiltro += "[" + VetField(ncampo) + "]" + IIf(Inclusive, ">=", ">") + valor + IIf(ncampo < VetField.Length - 1, " AND ", "")
            End If
        Next
        RangeMin = strFiltro
    End Sub

    ''' <summary>
    ''' Splits the list on commas without trimming, so the names must be given without spaces around
    ''' them.
    ''' </summary>
    Public Sub SetMinRangeCompositeKey(ByVal Fields As String, ByVal Inclusive As Boolean, ByVal ParamArray Values() As Object) Implements IBtrvTable.SetMinRangeCompositeKey
        SetMinRangeCompositeKey(Fields.Split(","c), Values, Inclusive)
    End Sub

    Public Sub SetMaxRangeCompositeKey(ByVal VetField As String(), ByVal VetValues() As Object, ByVal Inclusive As Boolean) Implements IBtrvTable.SetMaxRangeCompositeKey

    End Sub

    Public Sub SetMaxRangeCompositeKey(ByVal Fields As String, ByVal Inclusive As Boolean, ByVal ParamArray Values() As Object) Implements IBtrvTable.SetMaxRangeCompositeKey

    End Sub

    ''' <summary>
    ''' Clears the stored bounds and returns to DefaultView, which also drops any ordering set
    ''' through IndexNumber.
    ''' </summary>
    Public Sub SetRangeOff() Implements IBtrvTable.SetRangeOff
        Range = False
        RangeMin = ""
        RangeMax = ""
        View = Me.DefaultView
    End Sub

    ''' <summary>
    ''' Applies RangeMin as a view filter. When no minimum is stored, the view and RowIndex are left
    ''' unchanged.
    ''' </summary>
    Public Sub SetRangeOn() Implements IBtrvTable.SetRangeOn
        Dim strFiltro As String = ""
        Range = True
        If RangeMin <> "" Then strFiltro = RangeMin
        If strFiltro <> "" Then
            ' A rejected filter is ignored, keeping the previous view, but RowIndex is still
            ' reset.
            Try
                View = New DataView(Me, strFiltro, "", DataViewRowState.CurrentRows)
            Catch ex As Exception
            End Try
            RowIndex = -1
        End If
    End Sub

    Public Sub Clear() Implements IBtrvTable.Clear

    End Sub

    ''' <summary>
    ''' Adds one String column for each comma-separated name, then loads the file right away or,
    ''' when OnDemandLoad is set, only records the settings so the next Open can load it.
    ''' AutomaticReload is stored but not used anywhere here.
    ''' </summary>
    Public Sub ReadTextFile(ByVal FileName As String, ByVal ColumnNames As String, ByVal Separator As String, ByVal OnDemandLoad As Boolean, ByVal AutomaticReload As Boolean)
        ' Skipped while a deferred load is pending, so the call made by Open does not create
        ' duplicate columns.
        If Not OnDemandLoaded Then
            Dim aColumnNames() As String = ColumnNames.Split(","c)
            For i As Integer = 0 To aColumnNames.Length - 1
                Dim s As New DataColumn
                s.ColumnName = aColumnNames(i)
                s.DataType = System.Type.GetType("System.String")
                Me.Columns.Add(s)
            Next
        End If
        OnDemandFileName = FileName
        FileAutomaticReload = AutomaticReload
        If OnDemandLoad Then
            OnDemandColumnNames = ColumnNames
            OnDemandSeparator = Separator
            OnDemandLoaded = True
            Exit Sub
        End If

        Try
            ' The second argument lets the reader detect the encoding from a byte order mark.
            Dim creader As New System.IO.StreamReader(FileName, True)
            Try
                While Not creader.EndOfStream
                    Dim Linha As String = creader.ReadLine
                    ' Only the first character of Separator is used as the delimiter.
                    Dim aField() As String = Linha.Split(CChar(Separator))
                    Dim nrow As System.Data.DataRow = Me.NewRow
                    Dim Vazio As Boolean = True
                    For i As Integer = 0 To aField.Length - 1
                        ' Values are placed by position, so a line with more fields than there are
                        ' columns throws. The exception is discarded, which ends the read but
                        ' keeps the rows already added.
                        nrow(i) = aField(i)
                        ' Stays True only when every field on the line is empty, so blank lines
                        ' are skipped.
                        Vazio = Vazio And aField(i) = ""
                    Next
                    If Not Vazio Then
                        Rows.Add(nrow)
                    End If
                End While
            Catch ex As Exception
            Finally
                creader.Close()
            End Try
        Catch ex As Exception
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' A single key field name, stored in uppercase, together with its column type, used by Seek to
    ''' decide whether to quote values.
    ''' </summary>
    Private Class IndexField
        Public FieldName As String
        Public FieldType As System.Type
    End Class

    ''' <summary>
    ''' One key layout; Fields stays Nothing if none of the names given to AddIndex matched a
    ''' column.
    ''' </summary>
    Private Class Indice
        Public Nome As String
        Public IndexNumber As Integer
        Public Fields As List(Of IndexField)
    End Class

End Class

''' <summary>
''' Evaluates a one- or two-operand expression and gets variable values from whoever handles the
''' Variable event.
''' </summary>
Class Solver
    Public Delegate Sub VariableEventHandler(ByVal Variavel As String, ByRef Valor As Object)

    ''' <summary>
    ''' The handler receives the variable name and fills Valor by reference; an unhandled name
    ''' leaves the value Nothing.
    ''' </summary>
    Public Event Variable As VariableEventHandler


    ''' <summary>
    ''' Reads the first operand, then an optional operator and second operand. Without an operator
    ''' it returns the first operand. With a String first operand only "+" is handled, as
    ''' concatenation; otherwise it applies + - * / through late binding. An operator outside those
    ''' cases returns Nothing.
    ''' </summary>
    Public Function Eval(ByVal Exp As String) As Object
        Dim Operador As String
        Dim indice As Integer
        Dim result As Object
        Dim Token As String

        Dim Valor1 As Object = Nothing
        Dim Valor2 As Object = Nothing
        result = Nothing

        Token = UString.GetNextToken(Exp, indice, 0)
        ' A leading letter marks a variable, quotes mark a literal whose quote characters are
        ' trimmed, and anything else goes through Val, so "12abc" becomes 12.
        If Char.IsLetter(Token.Chars(0)) Then
            RaiseEvent Variable(Token, Valor1)
        ElseIf Token.Chars(0) = "'" Or Token.Chars(0) = Convert.ToChar(34) Then
            Valor1 = Token.Trim("'"c, Convert.ToChar(34))
        Else
            Valor1 = Val(Token)
        End If

        Operador = UString.GetNextToken(Exp, indice)

        If Operador <> "" Then
            Token = UString.GetNextToken(Exp)
            If Token <> "" AndAlso Char.IsLetter(Token.Chars(0)) Then
                RaiseEvent Variable(Token, Valor2)
            Else
                ' Unlike the first operand, a non-variable second operand stays as its raw text
                ' and is converted by late binding only when arithmetic uses it.
                Valor2 = Token
            End If

            ' The type of the first operand alone decides between concatenation and arithmetic.
            If TypeOf (Valor1) Is String Then
                Select Case Operador
                    Case "+"
                        result = Valor1.ToString & Valor2.ToString
                End Select
            Else
                Select Case Operador
                    Case "+"
                        result = Valor1 + Valor2
                    Case "-"
                        result = Valor1 - Valor2
                    Case "*"
                        result = Valor1 * Valor2
                    Case "/"
                        result = Valor1 / Valor2
                End Select
            End If
        Else
            Return Valor1
        End If

        Return result
    End Function

End Class

''' <summary>
''' Describes a record layout: fields go into a FieldCollection keyed by uppercase name, and indexes
''' are kept as BtrieveIndex objects.
''' </summary>
Public Class BtrvTableDef
    Friend Indexes As New ArrayList
    ''' <summary>
    ''' Capacity 200 is passed on to FieldCollection, which sets the maximum number of fields.
    ''' </summary>
    Friend Fields As New FieldCollection(200)
    Public DefaultTableName As String
    Public DefaultFileName As String

    ''' <summary>
    ''' Derives the record field type from the CLR type's full name. For a type outside the list,
    ''' BtrieveType keeps its default value. Adding a name that already exists in uppercase throws
    ''' from the collection's Hashtable.
    ''' </summary>
    Public Sub AddField(ByVal FieldName As String, ByVal FieldType As System.Type, ByVal FieldOffSet As Integer, ByVal FieldSize As Integer)
        Dim lfield As New BtrieveField
        lfield.Name = FieldName.ToUpper()
        lfield.Size = FieldSize
        lfield.SizeDisplay = FieldSize
        lfield.Caption = FieldName
        lfield.OffSet = FieldOffSet
        lfield.Type = FieldType
        Select Case FieldType.FullName
            Case "System.String"
                lfield.BtrieveType = TBtrieveFieldType.TString
            Case "System.Int32"
                lfield.BtrieveType = TBtrieveFieldType.TInt32
            Case "System.Int16"
                lfield.BtrieveType = TBtrieveFieldType.TInt16
            Case "System.Byte"
                lfield.BtrieveType = TBtrieveFieldType.TByte
            Case "System.Single"
                lfield.BtrieveType = TBtrieveFieldType.TSingle
            Case "System.Double"
                lfield.BtrieveType = TBtrieveFieldType.TDouble
        End Select
        Fields.Add(lfield.Name, lfield)
    End Sub

    ''' <summary>
    ''' Same as the sized overload, but with a size of 0.
    ''' </summary>
    Public Sub AddField(ByVal FieldName As String, ByVal FieldType As System.Type, ByVal FieldOffSet As Integer)
        AddField(FieldName, FieldType, FieldOffSet, 0)
    End Sub

    ''' <summary>
    ''' Derives the CLR type from the record field type; any type not listed becomes String.
    ''' </summary>
    Public Sub AddField(ByVal FieldName As String, ByVal FieldType As TBtrieveFieldType, ByVal FieldOffSet As Integer, ByVal FieldSize As Integer)
        Dim lfield As New BtrieveField
        lfield.Name = FieldName.ToUpper()
        lfield.Size = FieldSize
        lfield.SizeDisplay = FieldSize
        lfield.Caption = FieldName
        lfield.OffSet = FieldOffSet
        lfield.BtrieveType = FieldType
        Dim ltype As System.Type
        Select Case FieldType
            Case TBtrieveFieldType.TString
                ltype = System.Type.GetType("System.String")
            ' Date fields become DateTime or String depending on the shared
            ' BtrvTable.DatesAsDateType setting read when each field is added.
            Case TBtrieveFieldType.TReverseDate, TBtrieveFieldType.TDoubleDate
                If BtrvTable.DatesAsDateType Then
                    ltype = System.Type.GetType("System.DateTime")
                Else
                    ltype = System.Type.GetType("System.String")
                End If
                lfield.SizeDisplay = 10
            Case TBtrieveFieldType.TInt32
                ltype = System.Type.GetType("System.Int32")
            Case TBtrieveFieldType.TInt16
                ltype = System.Type.GetType("System.Int16")
            Case TBtrieveFieldType.TSingle
                ltype = System.Type.GetType("System.Single")
            Case TBtrieveFieldType.TDouble
                ltype = System.Type.GetType("System.Double")
            Case TBtrieveFieldType.TByte
                ltype = System.Type.GetType("System.Byte")
            Case Else
                ltype = System.Type.GetType("System.String")
        End Select
        lfield.Type = ltype
        Fields.Add(lfield.Name, lfield)
    End Sub

    Public Sub AddField(ByVal FieldName As String, ByVal FieldType As TBtrieveFieldType, ByVal FieldOffSet As Integer)
        AddField(FieldName, FieldType, FieldOffSet, 0)
    End Sub

    ''' <summary>
    ''' Uppercases the caller's array before passing it on, and CShort fails for key numbers outside
    ''' the Short range.
    ''' </summary>
    Public Sub AddIndex(ByVal IndexName As String, ByVal KeyNumber As Integer, ByVal ParamArray FieldNames() As String)
        For ncount As Integer = 0 To FieldNames.Length - 1
            FieldNames(ncount) = FieldNames(ncount).ToUpper()
        Next
        Indexes.Add(New BtrieveIndex(IndexName, FieldNames, CShort(KeyNumber)))
    End Sub

    ''' <summary>
    ''' Numbers the index by how many indexes already exist, so consecutive calls produce 0, 1, 2
    ''' and so on, unless explicit numbers were mixed in earlier.
    ''' </summary>
    Public Sub AddIndex(ByVal IndexName As String, ByVal ParamArray FieldNames() As String)
        AddIndex(IndexName, Indexes.Count, FieldNames)
    End Sub
End Class

''' <summary>
''' Fixed-size array of fields with a Hashtable that maps each name to its array position, so fields
''' can be looked up by position or by name.
''' </summary>
Class FieldCollection
    ''' <summary>
    ''' Hashtable keys are case-sensitive, so Item and Contains need the uppercase name, while
    ''' GetIndex uppercases the name itself.
    ''' </summary>
    Private Keys As New Hashtable
    Private Values() As BtrieveField
    Public Count As Integer = 0


    Public Sub New(Optional ByVal Capacity As Integer = 200)
        ' ReDim sets the upper bound, so a capacity of 200 gives 201 slots; adding beyond that
        ' throws.
        ReDim Values(Capacity)
    End Sub

    ''' <summary>
    ''' A duplicate key throws from Hashtable.Add before Count or the array are touched.
    ''' </summary>
    Public Sub Add(ByVal Key As String, ByVal Value As BtrieveField)
        Keys.Add(Key, Count)
        Value.Index = Count
        Values(Count) = Value
        Count += 1
    End Sub

    Default Public Property Item(ByVal Key As Integer) As BtrieveField
        Get
            ' Positions at or beyond Count return Nothing; the setter ignores them.
            If Key < Count Then
                Return Values(Key)
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal Value As BtrieveField)
            If Key < Count Then
                Values(Key) = Value
            End If
        End Set
    End Property

    Default Public Property Item(ByVal Key As String) As BtrieveField
        Get
            ' Returns Nothing for an unknown name; the setter ignores unknown names and does not
            ' add them.
            Dim idx As Object = Keys(Key)
            If Not idx Is Nothing Then
                Return Me.Item(CInt(idx))
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal Value As BtrieveField)
            Dim idx As Object = Keys(Key)
            If Not idx Is Nothing Then
                Me.Item(CInt(idx)) = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns the position of the field, or -1 when the name is unknown.
    ''' </summary>
    Public Function GetIndex(ByVal Key As String) As Integer
        Dim value As Object = Keys(Key.ToUpper)
        If Not value Is Nothing Then
            Return CInt(value)
        Else
            Return -1
        End If
    End Function

    Public Function Contains(ByVal Key As String) As Boolean
        Return Not Keys(Key) Is Nothing
    End Function
End Class
