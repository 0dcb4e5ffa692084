' Keeps records in memory as a DataTable and exposes them through the IBtrvTable cursor interface,
' where every read, write and move goes through the DataView in View at position RowIndex. Columns
' come from the caller or from ReadTextFile, which can put off reading the file until Open.
' AddIndex must follow the columns, since it keeps only field names that match existing columns.
' Open sets the starting View and must come before any move. After that, IndexNumber swaps in a
' view sorted on an index, Seek swaps in one filtered on its fields, and SetRangeOn or SetRangeOff
' swap in a range filter or the default view. IndexNumber and SetRangeOn leave RowIndex at -1, so
' a MoveFirst or MoveNext is needed before fields are read, while a successful Seek already stands
' on its first match.
Imports System.Collections.Generic
Imports System.Data

Public Class CALROLIAMemoryTable
    Inherits DataTable
    Implements IBtrvTable
    ''' <summary>
    ''' Status code returned by operations that succeed.
    ''' </summary>
    Private Const cTudoOk As Integer = 0
    ''' <summary>
    ''' Status code returned when a move passes either end, when the view is empty, or when Seek
    ''' finds nothing or has no index.
    ''' </summary>
    Private Const cEndOfFile As Integer = 4
    Private mvarEOF As Boolean = False
    Private mvarIsOpen As Boolean = False
    Private mvarKeyNumber As Integer = 0
    ''' <summary>
    ''' File, column list and separator remembered by a deferred ReadTextFile so that Open can load
    ''' the file later; OnDemandLoaded marks that such a load is pending.
    ''' </summary>
    Private OnDemandFileName, OnDemandColumnNames, OnDemandSeparator As String
    Private OnDemandLoaded As Boolean = False
    Private FileAutomaticReload As Boolean = False
    ''' <summary>
    ''' The view that all cursor access goes through. It is Nothing until Open, IndexNumber, Seek or
    ''' a range call assigns it, and each of those replaces it.
    ''' </summary>
    Private View As DataView
    ''' <summary>
    ''' RangeMin holds the filter expression built by SetMinRangeCompositeKey until SetRangeOn
    ''' applies it.
    ''' </summary>
    Private RangeMin, RangeMax As String
    Private Range As Boolean = False
    ''' <summary>
    ''' Nothing until the first AddIndex; IsIndexed, KeyNumber, Seek and the IndexNumber setter all
    ''' test for that.
    ''' </summary>
    Private ListaIndices As List(Of Indice)
    Private _RowIndex As Integer


    ''' <summary>
    ''' Position of the current row within View, not within Rows; -1 means there is no current row,
    ''' and FieldValue then reads as an empty string.
    ''' </summary>
    Public Property RowIndex() As Integer
        Get
            Return _RowIndex
        End Get
        Set(ByVal value As Integer)
            _RowIndex = value
        End Set
    End Property
    ''' <summary>
    ''' Upper-cased column name and column type of one index field; Seek uses the type to decide how
    ''' to write each value into its filter.
    ''' </summary>
    Private Class IndexField
        Public FieldName As String
        Public FieldType As Type
    End Class
    ''' <summary>
    ''' KeyNumber reports IndexNumber, but the IndexNumber setter and Seek look an index up by its
    ''' position in ListaIndices, so the two agree when indexes are added numbered 0, 1, 2 in order.
    ''' </summary>
    Private Class Indice
        Public Nome As String
        Public IndexNumber As Integer
        Public Fields As List(Of IndexField)
    End Class
    ''' <summary>
    ''' Names are matched to existing columns without regard to case, so columns must be defined
    ''' first. A name with no matching column is dropped, and if none match, Fields stays Nothing.
    ''' Example: with columns Codigo and Nome, AddIndex("K0", 0, "nome", "xx") stores one field,
    ''' NOME.
    ''' </summary>
    Public Sub AddIndex(ByVal IndexName As String, ByVal IndexNumber As Integer, ByVal ParamArray FieldList() As String)
        If ListaIndices Is Nothing Then
            ListaIndices = New List(Of Indice)
        End If
        Dim X As New Indice
        X.Nome = IndexName
        X.IndexNumber = IndexNumber
        For F As Integer = 0 To FieldList.Length - 1
            For I As Integer = 0 To Columns.Count - 1
                If FieldList(F).ToUpper = Columns(I).ColumnName.ToUpper Then
                    Dim y As New IndexField
                    y.FieldName = Columns(I).ColumnName.ToUpper
                    y.FieldType = Columns(I).DataType
                    If X.Fields Is Nothing Then
                        X.Fields = New List(Of IndexField)
                    End If
                    X.Fields.Add(y)
                    ' Only the first matching column is taken for each requested name.
                    Exit For
                End If
            Next
        Next

        ' Indexes keep the order in which they were added, which is also the order KeyNumber scans
        ' them.
        ListaIndices.Add(X)
    End Sub
    ''' <summary>
    ''' Each call appends a new row with only this one column set; the other columns get their
    ''' DefaultValue, which is DBNull unless one was assigned.
    ''' </summary>
    Public Sub AddRow(ByVal FieldName As String, ByVal FieldValue As Object)
        Dim lrow As DataRow = NewRow()
        lrow.Item(FieldName) = FieldValue
        Rows.Add(lrow)
    End Sub
    Public Sub AddRow(ByVal FieldIndex As Integer, ByVal FieldValue As Object)
        Dim lrow As DataRow = NewRow()
        lrow.Item(FieldIndex) = FieldValue
        Rows.Add(lrow)
    End Sub

    ''' <summary>
    ''' True once AddIndex has been called, even if that index matched no columns.
    ''' </summary>
    Public ReadOnly Property IsIndexed() As Boolean Implements IBtrvTable.IsIndexed
        Get
            Return Not (ListaIndices Is Nothing)
        End Get
    End Property
    Private _FileName As String
    Public Property FileName() As String Implements IBtrvTable.FileName
        Get
            Return _FileName
        End Get
        Set(ByVal Value As String)
            _FileName = Value
        End Set
    End Property

    ''' <summary>
    ''' Only clears the open flag; rows, indexes and the current view stay as they are.
    ''' </summary>
    Public Sub Close() Implements IBtrvTable.Close
        mvarIsOpen = False
    End Sub
    ''' <summary>
    ''' Shadows the DataTable method, so it runs only when called through this class or IBtrvTable;
    ''' a call through a DataTable reference reaches the base Dispose directly.
    ''' </summary>
    Public Shadows Sub Dispose() Implements IBtrvTable.Dispose
        Close()
        Clear()
        MyBase.Dispose()
    End Sub
    Public Property EOF() As Boolean Implements IBtrvTable.EOF
        Get
            Return mvarEOF
        End Get
        Set(ByVal Value As Boolean)
            mvarEOF = Value
        End Set
    End Property
    ''' <summary>
    ''' DataColumnCollection.IndexOf returns -1 for an unknown name, and IsField relies on that.
    ''' </summary>
    Public ReadOnly Property FieldIndex(ByVal Name As String) As Integer Implements IBtrvTable.FieldIndex
        Get
            Return Columns.IndexOf(Name)
        End Get
    End Property
    ''' <summary>
    ''' Implements IBtrvTable.Item, so the interface's Item gives a column name by position.
    ''' </summary>
    Public ReadOnly Property FieldName(ByVal Index As Integer) As String Implements IBtrvTable.Item
        Get
            Return Columns(Index).ColumnName
        End Get
    End Property
    Public ReadOnly Property FieldType(ByVal Index As Integer) As System.Type Implements IBtrvTable.FieldType
        Get
            Return Columns(Index).DataType
        End Get
    End Property
    Public ReadOnly Property FieldType(ByVal FieldName As String) As System.Type Implements IBtrvTable.FieldType
        Get
            Return Columns(FieldName).DataType
        End Get
    End Property
    ''' <summary>
    ''' Maps the column's .NET type by its full name, and every other type, DateTime or Int64
    ''' included, is reported as TString. Example: a Double column gives TDouble.
    ''' </summary>
    Public ReadOnly Property FieldBtrieveType(ByVal Index As Integer) As TBtrieveFieldType Implements IBtrvTable.FieldBtrieveType
        Get
            Select Case Columns(Index).DataType.FullName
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
            End Select
            Return TBtrieveFieldType.TString
        End Get
    End Property
    ''' <summary>
    ''' Same mapping as the positional overload, with the column looked up by name.
    ''' </summary>
    Public ReadOnly Property FieldBtrieveType(ByVal FieldName As String) As TBtrieveFieldType Implements IBtrvTable.FieldBtrieveType
        Get
            Select Case Columns(FieldName).DataType.FullName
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
            End Select
            Return TBtrieveFieldType.TString
        End Get
    End Property
    ''' <summary>
    ''' DataColumn.MaxLength is -1 for a column without a length limit, so only columns given a
    ''' MaxLength report a real size.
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
    ''' Reads through View, so the value comes from the row at RowIndex in the current sort or
    ''' filter order; with RowIndex -1 the getter answers an empty string.
    ''' </summary>
    Public Property FieldValue(ByVal FieldName As String) As Object Implements IBtrvTable.FieldValue
        Get
            If RowIndex <> -1 Then
                Return View.Item(RowIndex).Item(FieldName)
            Else
                Return ""
            End If
        End Get
        Set(ByVal value As Object)
            View.Item(RowIndex).Item(FieldName) = value
        End Set
    End Property
    Public Property FieldValue(ByVal FieldIndex As Integer) As Object Implements IBtrvTable.FieldValue
        Get

            If RowIndex <> -1 Then
                Return View.Item(RowIndex).Item(FieldIndex)
            Else
                Return ""
            End If
        End Get
        Set(ByVal value As Object)
            View.Item(RowIndex).Item(FieldIndex) = value
        End Set
    End Property
    ''' <summary>
    ''' Copies the current row's values in column order; pRow must already hold at least FieldCount
    ''' elements, and RowIndex must point at a row.
    ''' </summary>
    Public Sub GetFieldValues(ByVal pRow() As System.Object) Implements IBtrvTable.GetFieldValues
        For I As Integer = 0 To Me.Columns.Count - 1
            pRow(I) = View.Item(RowIndex).Item(I)
        Next
    End Sub
    Public ReadOnly Property IsField(ByVal FieldName As String) As Boolean Implements IBtrvTable.IsField
        Get
            Return Not (Columns.IndexOf(FieldName) = -1)
        End Get
    End Property
    ''' <summary>
    ''' True when KeyNumber finds an index whose joined fields equal, or start with, the requested
    ''' names.
    ''' </summary>
    Public ReadOnly Property IsKey(ByVal ParamArray FieldName() As String) As Boolean Implements IBtrvTable.IsKey
        Get
            Return Not (KeyNumber(FieldName) = -1)
        End Get
    End Property
    Public Property IsOpen() As Boolean Implements IBtrvTable.IsOpen
        Get
            Return mvarIsOpen
        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property
    ''' <summary>
    ''' A new number rebuilds View sorted on that index and sets RowIndex to -1, while assigning the
    ''' current number does nothing. Since the number starts at 0, setting 0 before any other value
    ''' keeps whatever view Open chose.
    ''' </summary>
    Public Property IndexNumber() As Short Implements IBtrvTable.IndexNumber
        Get
            Return CShort(mvarKeyNumber)
        End Get
        Set(ByVal Value As Short)
            If mvarKeyNumber <> Value Then
                mvarKeyNumber = Value
                If ListaIndices Is Nothing Then
                    ' Without indexes the number is still stored, but only the default, unsorted
                    ' view is used.
                    View = DefaultView
                    RowIndex = -1
                    Exit Property
                End If
                Dim ordenacao As String
                Dim ind As Indice
                ' The number is used as a position in ListaIndices.
                ind = ListaIndices(mvarKeyNumber)
                ordenacao = ""
                For I As Integer = 0 To ind.Fields.Count - 1
                    ' Builds a sort string such as "[CODIGO],[NOME]"; the brackets let names with
                    ' spaces or symbols through.
                    ordenacao += "[" & ind.Fields(I).FieldName & "]" & IIf(I < ind.Fields.Count - 1, ",", "")
                Next
                Try
                    View = New DataView(Me, "", ordenacao, DataViewRowState.CurrentRows)
                Catch ex As Exception
                    ' If the sort string is rejected, the default view is used, without any order.
                    View = DefaultView
                End Try
                ' The cursor is left before the first row, so MoveNext or MoveFirst lands on row 0
                ' of the new order.
                RowIndex = -1
            End If
        End Set
    End Property
    Public Property LastError() As Integer Implements IBtrvTable.LastError
        Get
            Return cTudoOk
        End Get
        Set(ByVal Value As Integer)
        End Set
    End Property

    ''' <summary>
    ''' Requested names are joined up to the first empty one and compared with each index's joined
    ''' field names. Stored names are upper-case, and requested ones are upper-cased. Example:
    ''' index (CODIGO, NOME) gives "CODIGONOME", and a request for CODIGO alone is a prefix match.
    ''' With no names, every index is a prefix match.
    ''' </summary>
    Public ReadOnly Property KeyNumber(ByVal ParamArray FieldName() As Object) As Integer Implements IBtrvTable.KeyNumber
        Get
            If ListaIndices Is Nothing OrElse ListaIndices.Count = 0 Then Return -1

            Dim indSel As Indice
            Dim fName As String
            Dim IndiceParcialSelecionado As Integer = -1
            Dim pos As Integer
            Dim fDesejado As String = ""
            For pos = 0 To FieldName.Length - 1
                ' Names are joined until the first empty one, and an entry that is Nothing also
                ' counts as empty under VB string comparison.
                If FieldName(pos) <> "" Then
                    fDesejado += CStr(FieldName(pos)).ToUpper
                Else
                    Exit For
                End If
            Next

            For ind As Integer = 0 To ListaIndices.Count - 1
                indSel = ListaIndices(ind)
                fName = ""
                For i As Integer = 0 To indSel.Fields.Count - 1
                    If indSel.Fields(i).FieldName = "" Then Exit For
                    fName += indSel.Fields(i).FieldName
                Next
                ' An exact match wins at once, even over a prefix match found earlier.
                If fName = fDesejado Then Return indSel.IndexNumber
                ' Among prefix matches, the one scanned last replaces any earlier one. Example:
                ' indexes 0 (CODIGO, NOME) and 1 (CODIGO, DATA), asked for CODIGO, give 1.
                If fName.Length > fDesejado.Length AndAlso fDesejado = fName.Substring(0, fDesejado.Length) Then IndiceParcialSelecionado = indSel.IndexNumber
            Next
            ' não achou índice perfeito, se encontrou algum índice parcial, responde-o
            If IndiceParcialSelecionado <> -1 Then
                Return IndiceParcialSelecionado
            Else
                Return -1
            End If
        End Get
    End Property
    Public Sub AddNew() Implements IBtrvTable.AddNew

    End Sub
    Public Function Update() As Integer Implements IBtrvTable.Update
        Return cTudoOk
    End Function
    Public Function Insert() As Integer Implements IBtrvTable.Insert
        Return cTudoOk
    End Function
    Public Function Delete() As Integer Implements IBtrvTable.Delete
        Return cTudoOk
    End Function
    ''' <summary>
    ''' Needs View to be set, which Open does; on an empty view RowIndex keeps its old value and
    ''' only EOF changes.
    ''' </summary>
    Public Function MoveFirst() As Integer Implements IBtrvTable.MoveFirst

        If View.Count = 0 Then
            mvarEOF = True
            Return cEndOfFile
        End If

        mvarEOF = False
        ' Row 0 of View, which is the first row in the current sort or filter order.
        RowIndex = 0

        Return cTudoOk
    End Function
    Public Function MoveLast() As Integer Implements IBtrvTable.MoveLast
        If View.Count = 0 Then
            mvarEOF = True
            Return cEndOfFile
        End If

        mvarEOF = False
        RowIndex = View.Count - 1

        Return cTudoOk
    End Function
    ''' <summary>
    ''' Advances before checking, so from the RowIndex of -1 left by IndexNumber or SetRangeOn, the
    ''' first call lands on row 0. Past the end, RowIndex stays equal to View.Count. EOF is only set
    ''' here; Open, MoveFirst and MoveLast clear it.
    ''' </summary>
    Public Function MoveNext() As Integer Implements IBtrvTable.MoveNext
        RowIndex = RowIndex + 1
        If RowIndex >= View.Count Then
            mvarEOF = True
            Return cEndOfFile
        End If

        Return cTudoOk
    End Function
    ''' <summary>
    ''' Refuses to move below row 0 and returns cEndOfFile without touching EOF.
    ''' </summary>
    Public Function MovePrevious() As Integer Implements IBtrvTable.MovePrevious
        If RowIndex = 0 Then
            Return cEndOfFile
        End If

        RowIndex = RowIndex - 1

        Return cTudoOk
    End Function
    ''' <summary>
    ''' A load put off by ReadTextFile happens here, so a file registered with OnDemandLoad is read
    ''' only when the table is opened.
    ''' </summary>
    Public Function Open(Optional ByVal pFileName As String = "", Optional ByVal pOpenMode As BtrvTable.eOpenMode = BtrvTable.eOpenMode.Normal) As Integer Implements IBtrvTable.Open
        If OnDemandLoaded = True Then
            ' OnDemandLoaded is still True during this call, which makes ReadTextFile skip adding
            ' the columns a second time; it is cleared only afterwards.
            ReadTextFile(OnDemandFileName, OnDemandColumnNames, OnDemandSeparator, False, FileAutomaticReload)
            OnDemandLoaded = False
        End If
        If Rows.Count <> 0 Then
            mvarEOF = False
            RowIndex = 0
        Else
            mvarEOF = True
        End If
        ' A view already sorted or filtered by earlier calls is kept; the default view is used
        ' only when none exists.
        If View Is Nothing Then
            View = DefaultView
        End If
        mvarIsOpen = True
        Return cTudoOk
    End Function
    ''' <summary>
    ''' Filters on the fields of the index chosen by IndexNumber. Each value is paired with the
    ''' field in the same position, op is placed between them, and the parts are joined with "and".
    ''' Example: op "=" with values 5 and "Ana" on an index of Int32 CODIGO and String NOME gives
    ''' "[CODIGO]=5 and [NOME]='Ana'".
    ''' </summary>
    Public Function Seek(ByVal op As String, ByVal ParamArray Values() As Object) As Integer Implements IBtrvTable.Seek
        If ListaIndices Is Nothing Then
            Return cEndOfFile
        End If
        Dim ind As Indice
        Dim sql As String
        Dim valor As String

        ind = ListaIndices(mvarKeyNumber)
        sql = ""
        For I As Integer = 0 To Values.Length - 1
            If ind.Fields(I).FieldType Is Type.GetType("System.String") Then
                ' Quotes inside text are doubled so that the value stays one literal, e.g. O'Neil
                ' becomes 'O''Neil'.
                valor = "'" & Convert.ToString(Values(I)).Replace("'", "''") & "'"
            ElseIf ind.Fields(I).FieldType Is Type.GetType("System.DateTime") AndAlso IsDate(Values(I)) Then
                ' A date literal goes between # as month/day/year, whatever the current culture.
                valor = "#" & CDate(Values(I)).ToString("MM/dd/yyyy HH:mm:ss", Globalization.CultureInfo.InvariantCulture) & "#"
            Else
                ' Numbers take the invariant decimal point that the filter reads.
                valor = Convert.ToString(Values(I), Globalization.CultureInfo.InvariantCulture)
            End If
            sql += "[" & ind.Fields(I).FieldName & "]" & op & valor & IIf(I < Values.Length - 1, " and ", "")
        Next
        Try
            ' The filtered view has no sort, so it replaces any sorted view and the matches come
            ' in table order.
            View = New DataView(Me, sql, "", DataViewRowState.CurrentRows)
            If Not View Is Nothing AndAlso View.Count > 0 Then
                ' On a match the cursor stands on the first match, so FieldValue can be read
                ' without a move.
                RowIndex = 0
                Return cTudoOk
            End If
            RowIndex = -1
            Return cEndOfFile

        Catch ex As Exception
            ' A filter that the DataView rejects falls back to the unfiltered default view with no
            ' current row.
            View = DefaultView
            RowIndex = -1
            Return cEndOfFile
        End Try
    End Function
    Public Sub SetMaxRange(ByVal KeyField As String, ByVal VMax As Object, Optional ByVal Inclusive As Boolean = True) Implements IBtrvTable.SetMaxRange
        SetMaxRangeCompositeKey(New String() {KeyField}, New Object() {VMax}, Inclusive)
    End Sub
    ''' <summary>
    ''' Single-field form that wraps the field and value in one-element arrays for
    ''' SetMinRangeCompositeKey.
    ''' </summary>
    Public Sub SetMinRange(ByVal KeyField As String, ByVal VMin As Object, Optional ByVal Inclusive As Boolean = True) Implements IBtrvTable.SetMinRange
        SetMinRangeCompositeKey(New String() {KeyField}, New Object() {VMin}, Inclusive)
    End Sub
    Public Sub SetRange(ByVal KeyField As String, ByVal VMin As Object, ByVal VMax As Object) Implements IBtrvTable.SetRange
    End Sub


    ''' <summary>
    ''' Only builds the lower-bound filter into RangeMin, and nothing is filtered until SetRangeOn.
    ''' Each field gets its own condition, joined with AND, so a row must meet every bound
    ''' separately. Example: fields CODIGO and NOME with values 10 and "A", inclusive, give
    ''' "[CODIGO]&gt;=10 AND [NOME]&gt;='A'".
    ''' </summary>
    Public Sub SetMinRangeCompositeKey(ByVal VetField() As String, ByVal VetValues() As Object, ByVal Inclusive As Boolean) Implements IBtrvTable.SetMinRangeCompositeKey
        Dim str As String = ""
        For I As Integer = 0 To VetField.Length - 1
            ' Empty names are skipped together with their values, because VetValues is read at the
            ' same position as VetField.
            If VetField(I) = "" Then Continue For
            Dim s As String
            If TypeOf (VetValues(I)) Is String Then
                s = "'" & VetValues(I) & "'"
            Else
                s = VetValues(I).ToString
            End If
            str += "[" & VetField(I) & "]" & IIf(Inclusive, ">=", ">") & s & IIf(I < VetField.Length - 1, " AND ", "")
        Next
        RangeMin = str
    End Sub
    Public Sub SetMinRangeCompositeKey(ByVal Fields As String, ByVal Inclusive As Boolean, ByVal ParamArray Values() As Object) Implements IBtrvTable.SetMinRangeCompositeKey
        ' Splits on commas only, so names must not carry surrounding spaces; the values pair with
        ' the names by position.
        Dim VetField() As String = Fields.Split(","c)
        SetMinRangeCompositeKey(VetField, Values, Inclusive)
    End Sub
    Public Sub SetMaxRangeCompositeKey(ByVal VetField() As String, ByVal VetValues() As Object, ByVal Inclusive As Boolean) Implements IBtrvTable.SetMaxRangeCompositeKey

    End Sub
    Public Sub SetMaxRangeCompositeKey(ByVal Fields As String, ByVal Inclusive As Boolean, ByVal ParamArray Values() As Object) Implements IBtrvTable.SetMaxRangeCompositeKey


    End Sub
    ''' <summary>
    ''' Returns to the default view, which also drops any sort from IndexNumber and any Seek filter;
    ''' RowIndex is not reset.
    ''' </summary>
    Public Sub SetRangeOff() Implements IBtrvTable.SetRangeOff
        Range = False
        RangeMin = ""
        RangeMax = ""
        View = DefaultView
    End Sub
    ''' <summary>
    ''' Applies only the lower bound held in RangeMin; with no bound set, the view and cursor stay
    ''' unchanged.
    ''' </summary>
    Public Sub SetRangeOn() Implements IBtrvTable.SetRangeOn
        Dim SelString As String = ""
        Range = True
        If RangeMin <> "" Then SelString = RangeMin
        If SelString <> "" Then
            Try
                View = New DataView(Me, SelString, "", DataViewRowState.CurrentRows)

            Catch ex As Exception
            End Try
            ' If the filter was rejected, the previous view stays, but the cursor is still reset.
            RowIndex = -1
        End If
    End Sub
    Public Shadows Sub Clear() Implements IBtrvTable.Clear
    End Sub
    ''' <summary>
    ''' Adds one String column per comma-separated name, then either records the file for Open to
    ''' read later or reads it now.
    ''' </summary>
    Public Sub ReadTextFile(ByVal FileName As String, ByVal ColumnNames As String, ByVal Separator As String, ByVal OnDemandLoad As Boolean, ByVal AutomaticReload As Boolean)
        ' Skipped while a deferred load is pending, because the columns were already added when
        ' the load was put off.
        If Me.OnDemandLoaded = False Then
            Dim proxCampos As String() = ColumnNames.Split(","c)
            For p As Integer = 0 To proxCampos.Length - 1
                Dim c As New DataColumn
                c.ColumnName = proxCampos(p)
                c.DataType = Type.GetType("System.String")
                Me.Columns.Add(c)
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

        Dim arquivo As IO.StreamReader
        Try
            ' The True argument lets StreamReader detect the encoding from a byte order mark.
            arquivo = New IO.StreamReader(FileName, True)
            Dim valores() As String
            Dim row As DataRow
            Dim fim As Boolean
            Try
                While Not arquivo.EndOfStream
                    ' CChar keeps only the first character of Separator, so a longer separator
                    ' splits on its first character alone.
                    valores = arquivo.ReadLine.Split(CChar(Separator))
                    row = Me.NewRow()
                    fim = True
                    For I As Integer = 0 To valores.Length - 1
                        ' Values go to columns by position; a line with more values than columns
                        ' throws, which ends reading and keeps the rows added so far.
                        row.Item(I) = valores(I)
                        ' A line whose values are all empty, such as a blank line, is not added.
                        fim = fim And valores(I) = ""
                    Next
                    If Not fim Then
                        Me.Rows.Add(row)
                    End If
                End While
            Catch
                ' Any read error stops the loop, and Finally still closes the reader.
                Exit Try
            Finally
                arquivo.Close()
            End Try
        Catch
            ' If the file cannot be opened, the table keeps its columns and gets no rows, and
            ' nothing is reported to the caller.
            Exit Sub
        End Try
    End Sub
End Class
