''' <summary>
''' Presents either a DataTable with the adapter that filled it or a forward-only DbDataReader
''' through a cursor-style IRecordset of moves, BOF/EOF and field access. In table mode a row index
''' runs from -1 (before first) to Rows.Count (past last), and moving while an edit is pending
''' cancels it. AddNew or Edit followed by Update writes the change through the adapter. In reader
''' mode editing and backward moves return early; MoveNext reads the next record, and an index of -1
''' marks the end.
''' </summary>
Friend Class AdoNetRecordset
    Implements IRecordset
    Implements IDisposable
    ''' <summary>
    ''' Delete, Requery, Update and DataTableSchema need this set; a DataTable wrapped without an
    ''' adapter leaves it Nothing.
    ''' </summary>
    Private _dataAdapter As System.Data.Common.DbDataAdapter
    Private _dataTable As System.Data.DataTable
    ''' <summary>
    ''' Detached row created by AddNew. It is not in Rows until Update, so while the mode is
    ''' EditAdd, FieldVal reads and writes this row instead.
    ''' </summary>
    Private _newRow As System.Data.DataRow
    Private _dataReader As System.Data.Common.DbDataReader
    Private _isReader As Boolean = False
    ''' <summary>
    ''' Table mode starts on the first row (0); reader mode starts at -1 and counts records read.
    ''' </summary>
    Private _rowIndex As Integer = 0
    Private _editMode As RecordsetEditMode = RecordsetEditMode.EditNone

    Public Sub New()
    End Sub

    Public Sub New(ByVal dt As System.Data.DataTable, ByVal da As System.Data.Common.DbDataAdapter)
        Me.New()
        _dataTable = dt
        _dataAdapter = da
    End Sub

    Public Sub New(ByVal dr As System.Data.Common.DbDataReader)
        Me.New()
        _dataReader = dr
        _isReader = True
        ' With -1 EOF stays true until MoveNext reads a first record, which ExecuteReader does
        ' right away.
        _rowIndex = -1
    End Sub

    ''' <summary>
    ''' Closing a reader opened with CloseConnection also closes the database connection.
    ''' </summary>
    Public Sub Dispose() Implements System.IDisposable.Dispose
        If _dataReader IsNot Nothing Then
            _dataReader.Close()
            _dataReader = Nothing
        End If

        If _dataTable IsNot Nothing Then
            _dataTable.Dispose()
            _dataTable = Nothing
        End If

        If _dataAdapter IsNot Nothing Then
            _dataAdapter.Dispose()
            _dataAdapter = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Fills each null column: String gets "", Date gets gcdtmZero, and any other type gets 0,
    ''' which the column must accept. Always returns True.
    ''' </summary>
    Public Shared Function RemoveNulls(ByVal dt As System.Data.DataTable, ByVal row As System.Data.DataRow) As Boolean
        Dim i As Integer
        Dim dataType As Type

        For i = 0 To dt.Columns.Count - 1
            If row.IsNull(i) Then
                dataType = dt.Columns(i).DataType

                If dataType Is GetType(String) Then
                    row(i) = String.Empty
                ElseIf dataType Is GetType(Date) Then
                    row(i) = gcdtmZero
                Else
                    row(i) = 0
                End If
            End If
        Next i

        Return True
    End Function

    ''' <summary>
    ''' In reader mode each access builds a new table from whatever the reader still holds.
    ''' </summary>
    Public ReadOnly Property DataTableObject() As System.Data.DataTable
        Get
            If _isReader Then
                _dataTable = New System.Data.DataTable
                _dataTable.Load(_dataReader)
            End If

            Return _dataTable
        End Get
    End Property

    Public ReadOnly Property DataTableSchema() As System.Data.DataTable
        Get
            ' FillSchema applies source schema details such as keys to the table; an adapter is
            ' required.
            Return _dataAdapter.FillSchema(DataTableObject, System.Data.SchemaType.Source)
        End Get
    End Property

    Public Sub AddNew() Implements IRecordset.AddNew
        If _isReader Then Return
        _newRow = _dataTable.NewRow
        _editMode = RecordsetEditMode.EditAdd
    End Sub

    ''' <summary>
    ''' With no pending new row, this discards changes made since Edit called BeginEdit on the
    ''' current row.
    ''' </summary>
    Public Sub CancelUpdate() Implements IRecordset.CancelUpdate
        If _isReader Then Return
        If _newRow Is Nothing Then
            _dataTable.Rows(_rowIndex).CancelEdit()
        Else
            _newRow = Nothing
        End If

        _editMode = RecordsetEditMode.EditNone
    End Sub

    ''' <summary>
    ''' Copies only the structure, without rows, shares the same adapter and starts at index 0.
    ''' </summary>
    Public Function Clone() As IRecordset Implements IRecordset.Clone
        If _isReader Then Return Nothing
        Return New AdoNetRecordset(_dataTable.Clone, _dataAdapter)
    End Function

    Public Sub CloseRecordset() Implements IRecordset.CloseRecordset
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' The adapter writes the delete at once, and the row then leaves Rows. For example, deleting
    ''' index 2 of 3 rows leaves Count 2, so the index steps back to 1.
    ''' </summary>
    Public Sub Delete() Implements IRecordset.Delete
        If _isReader Then Return
        _dataTable.Rows(_rowIndex).Delete()
        _dataAdapter.Update(_dataTable)

        If _rowIndex >= _dataTable.Rows.Count Then
            _rowIndex -= 1
        End If

        _editMode = RecordsetEditMode.EditNone
    End Sub

    Public Sub Edit() Implements IRecordset.Edit
        If _isReader Then Return
        _dataTable.Rows(_rowIndex).BeginEdit()
        _editMode = RecordsetEditMode.EditInProgress
    End Sub

    ''' <summary>
    ''' Uses DataTable filter syntax, e.g. "Id = 5", and moves to the first match; with no match the
    ''' cursor is placed at EOF.
    ''' </summary>
    Public Function FindFirst(ByVal criteria As String) As Boolean Implements IRecordset.FindFirst
        If _isReader Then Return False
        Dim foundRows() As System.Data.DataRow

        foundRows = _dataTable.Select(criteria)

        If foundRows.Length = 0 Then
            _rowIndex = _dataTable.Rows.Count  ' EOF
            Return False
        End If

        _rowIndex = _dataTable.Rows.IndexOf(foundRows(0))
        Return True
    End Function

    Public Sub MoveFirst() Implements IRecordset.MoveFirst
        If _isReader Then Return
        If _editMode <> RecordsetEditMode.EditNone Then CancelUpdate()
        _rowIndex = 0
    End Sub

    Public Sub MoveLast() Implements IRecordset.MoveLast
        If _isReader Then Return
        If _editMode <> RecordsetEditMode.EditNone Then CancelUpdate()
        _rowIndex = _dataTable.Rows.Count - 1
    End Sub

    Public Sub MoveNext() Implements IRecordset.MoveNext
        If _isReader Then
            If _dataReader.Read() Then
                _rowIndex += 1
            Else
                _rowIndex = -1
            End If
        Else
            If _editMode <> RecordsetEditMode.EditNone Then CancelUpdate()
            ' Stops at Rows.Count, so repeated calls at the end keep EOF true.
            If _rowIndex < _dataTable.Rows.Count Then _rowIndex += 1
        End If
    End Sub

    Public Sub MovePrevious() Implements IRecordset.MovePrevious
        If _isReader Then Return
        If _editMode <> RecordsetEditMode.EditNone Then CancelUpdate()
        ' Stops at -1, which is BOF.
        If _rowIndex >= 0 Then _rowIndex -= 1
    End Sub

    ''' <summary>
    ''' Refetches through the adapter's select command and returns to the first row; the edit mode
    ''' is left unchanged.
    ''' </summary>
    Public Sub Requery() Implements IRecordset.Requery
        If _isReader Then Return
        _dataTable.Clear()
        _dataAdapter.Fill(_dataTable)
        _rowIndex = 0
    End Sub

    ''' <summary>
    ''' Applies the pending row edit or appends the new row and moves onto it. The adapter then
    ''' writes every pending change in the table, not only this row, and the write count is
    ''' returned.
    ''' </summary>
    Public Function Update(Optional ByVal removeNulls As Boolean = False) As Integer Implements IRecordset.Update
        If _isReader Then Return 0
        If removeNulls Then
            If _newRow Is Nothing Then
                AdoNetRecordset.RemoveNulls(_dataTable, _dataTable.Rows(_rowIndex))
            Else
                AdoNetRecordset.RemoveNulls(_dataTable, _newRow)
            End If
        End If

        If _newRow Is Nothing Then
            _dataTable.Rows(_rowIndex).EndEdit()
        Else
            _dataTable.Rows.Add(_newRow)
            _rowIndex = _dataTable.Rows.Count - 1
            _newRow = Nothing
        End If
        _editMode = RecordsetEditMode.EditNone

        Return _dataAdapter.Update(_dataTable)
    End Function

    ''' <summary>
    ''' One-based: index 0 gives 1, and BOF (-1) gives 0.
    ''' </summary>
    Public ReadOnly Property AbsolutePosition() As Integer Implements IRecordset.AbsolutePosition
        Get
            Return _rowIndex + 1
        End Get
    End Property

    Public ReadOnly Property BOF() As Boolean Implements IRecordset.BOF
        Get
            Return _rowIndex < 0
        End Get
    End Property

    ''' <summary>
    ''' A bookmark is just the row index, so it names a position rather than a particular row.
    ''' </summary>
    Public Property Bookmark() As Object Implements IRecordset.Bookmark
        Get
            Return _rowIndex
        End Get
        Set(ByVal value As Object)
            _rowIndex = CInt(value)
        End Set
    End Property

    Public ReadOnly Property EditMode() As Short Implements IRecordset.EditMode
        Get
            Return CShort(_editMode)
        End Get
    End Property

    ''' <summary>
    ''' In reader mode EOF uses the same test as BOF, because the end is marked by -1.
    ''' </summary>
    Public ReadOnly Property EOF() As Boolean Implements IRecordset.EOF
        Get
            If _isReader Then
                Return _rowIndex < 0
            Else
                Return _rowIndex >= _dataTable.Rows.Count
            End If
        End Get
    End Property

    Public ReadOnly Property FieldsCount() As Integer Implements IRecordset.FieldsCount
        Get
            If _isReader Then
                Return _dataReader.FieldCount
            Else
                Return _dataTable.Columns.Count
            End If
        End Get
    End Property

    Public ReadOnly Property FieldName(ByVal fieldIndex As Integer) As String
        Get
            If _isReader Then
                Return _dataReader.GetName(fieldIndex)
            Else
                Return _dataTable.Columns(fieldIndex).ColumnName
            End If
        End Get
    End Property

    ''' <summary>
    ''' DBNull is read as Nothing and Nothing is written as DBNull, so callers never see DBNull.
    ''' </summary>
    Public Property FieldVal(ByVal fieldIndex As Object) As Object Implements IRecordset.FieldVal
        Get
            If _isReader Then
                If System.DBNull.Value.Equals(_dataReader.Item(fieldIndex)) Then
                    Return Nothing
                End If
                Return _dataReader.Item(fieldIndex)
            Else
                Dim dr As System.Data.DataRow

                If _editMode = RecordsetEditMode.EditAdd Then
                    dr = _newRow
                Else
                    dr = _dataTable.Rows(_rowIndex)
                End If

                If dr.IsNull(fieldIndex) Then
                    Return Nothing
                End If

                Return dr.Item(fieldIndex)
            End If
        End Get
        Set(ByVal Value As Object)
            If _isReader Then Return

            If Value Is Nothing Then
                Value = DBNull.Value
            End If

            If _editMode = RecordsetEditMode.EditAdd Then
                _newRow.Item(fieldIndex) = Value
            Else
                _dataTable.Rows(_rowIndex).Item(fieldIndex) = Value
            End If
        End Set
    End Property

    Default Public Property Item(ByVal fieldIndex As Object) As Object Implements IRecordset.Item
        Get
            Return FieldVal(fieldIndex)
        End Get
        Set(ByVal Value As Object)
            FieldVal(fieldIndex) = Value
        End Set
    End Property

    Public ReadOnly Property NoMatch() As Boolean Implements IRecordset.NoMatch
        Get
            ' True when the cursor is off either end, e.g. after a failed FindFirst places it at
            ' EOF.
            Return Me.BOF Or Me.EOF
        End Get
    End Property

    Public ReadOnly Property PercentPosition() As Single Implements IRecordset.PercentPosition
        Get
            If _isReader Then
                Return 0
            End If

            If _dataTable.Rows.Count < 1 Then
                Return 0
            End If

            If _rowIndex < 0 Then
                Return 0
            End If

            If _rowIndex >= _dataTable.Rows.Count Then
                Return 100
            End If

            ' For example, 4 rows at index 1 give AbsolutePosition 2, and 2 / 4 * 100 = 50.
            Return CSng(AbsolutePosition / _dataTable.Rows.Count * 100)
        End Get
    End Property

    Public ReadOnly Property RecordCount() As Integer Implements IRecordset.RecordCount
        Get
            ' A reader cannot count ahead, so this only reports whether any rows exist (1) or not
            ' (0).
            If _isReader Then
                If _dataReader.HasRows Then
                    Return 1
                End If

                Return 0
            End If

            Return _dataTable.Rows.Count
        End Get
    End Property
End Class
