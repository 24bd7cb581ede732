' Lets code written for VB arrays with arbitrary lower bounds keep its data in a DataTable that a
' C1 TrueDBGrid can bind to. Redim fixes the column bounds on its first call and afterwards only
' resizes rows. UpperBound and LowerBound are computed from the stored offsets plus the table's
' counts. Columns get no names here, so BindToGrid copies the DataTable's default names into each
' grid DataField.
Imports System.Windows.Forms
''' <summary>
''' An array-like wrapper over a DataTable. Value, IsEmpty and SetEmpty reach table row nRow - LoRow
''' and column nColumn - LoCol. RemoveRowAt and InsertRowAt take raw table positions with no offset.
''' </summary>
Public Class GXArray

    ''' <summary>
    ''' Bound grids receive this same table, so grid edits and Value writes act on one set of rows.
    ''' </summary>
    Private X As New DataTable
    ''' <summary>
    ''' False until the first Redim. After that, Redim refuses to change the column bounds.
    ''' </summary>
    Private bDim As Boolean
    Private LoRow As Integer
    Private LoCol As Integer

    ''' <summary>
    ''' Maps grid column i to table column i by position. The table needs at least as many columns
    ''' as the grid, or X.Columns(i) throws.
    ''' </summary>
    Public Sub BindToGrid(ByVal DbGrid As C1.Win.C1TrueDBGrid.C1TrueDBGrid)
        Dim i As Integer
        For i = 0 To DbGrid.Columns.Count - 1
            DbGrid.Columns(i).DataField = X.Columns(i).ColumnName
        Next i
        DbGrid.SetDataBinding(X, "", True)
    End Sub

    ''' <summary>
    ''' Creates one table column per grid column: Boolean for checkbox columns and Object otherwise.
    ''' New columns are appended after any the table already has, while BindToGrid maps from
    ''' position 0.
    ''' </summary>
    Public Sub BindToGrid(ByVal DbGrid As C1.Win.C1TrueDBGrid.C1TrueDBGrid, ByVal bCreateColumns As Boolean)
        If bCreateColumns Then
            For Each Col As C1.Win.C1TrueDBGrid.C1DataColumn In DbGrid.Columns
                Select Case Col.ValueItems.Presentation
                    Case C1.Win.C1TrueDBGrid.PresentationEnum.CheckBox
                        AddColumn(GetType(System.Boolean))
                    Case Else
                        AddColumn(GetType(Object))
                End Select
            Next
        End If
        BindToGrid(DbGrid)
    End Sub
    Public Sub AddColumnsRange(ByVal ParamArray Types() As Type)
        For Each Type As Type In Types
            Dim Column As New DataColumn
            Column.DataType = Type
            X.Columns.Add(Column)
        Next
    End Sub

    Public Sub AddColumn(ByVal type As Type)
        Dim Column As New DataColumn
        Column.DataType = type
        X.Columns.Add(Column)
    End Sub

    Public Sub AddColumn(ByVal type As Type, ByVal number As Integer)
        Dim Column As DataColumn

        Dim i As Integer
        For i = 1 To number
            Column = New DataColumn
            Column.DataType = type
            X.Columns.Add(Column)
        Next i
    End Sub

    Public Sub Clear()
        X.Clear()
    End Sub

    Public Property NumberOfRows() As Integer
        Get
            Return X.Rows.Count
        End Get
        Set(ByVal Value As Integer)

            Dim ArrayRowCount As Integer = X.Rows.Count
            If Value = 0 Then
                Me.Clear()
            ElseIf Value > ArrayRowCount Then
                For i As Integer = 1 To Value - ArrayRowCount
                    X.Rows.Add(X.NewRow())
                Next
            ElseIf ArrayRowCount > Value Then
                For i As Integer = 1 To ArrayRowCount - Value
                    X.Rows.RemoveAt(X.Rows.Count - 1)
                Next
            End If

        End Set
    End Property

    ''' <summary>
    ''' After Redim(1, 10, 1, 3), Value(1, 1) reaches table row 0, column 0. New rows start as
    ''' DBNull, so IsEmpty is True until a value is set. Assigning Nothing stores an empty string,
    ''' not DBNull, so it does not make a cell empty.
    ''' </summary>
    Default Public Property Value(ByVal nRow As Integer, ByVal nColumn As Integer) As Object
        Get
            Return X.Rows.Item(nRow - LoRow).Item(nColumn - LoCol)
        End Get
        Set(ByVal Value As Object)
            If Value Is Nothing Then Value = ""
            X.Rows.Item(nRow - LoRow).Item(nColumn - LoCol) = Value
        End Set
    End Property

    Public Function IsEmpty(ByVal nRow As Integer, ByVal nColumn As Integer) As Boolean
        Return IsDBNull(X.Rows.Item(nRow - LoRow).Item(nColumn - LoCol))
    End Function

    Public Sub SetEmpty(ByVal nRow As Integer, ByVal nColumn As Integer)
        X.Rows.Item(nRow - LoRow).Item(nColumn - LoCol) = DBNull.Value
    End Sub

    Public Sub RemoveRowAt(ByVal index As Integer)
        X.Rows.RemoveAt(index)
    End Sub

    ''' <summary>
    ''' An index at or past the end appends a row. Otherwise the table is copied, cleared and
    ''' rebuilt, with the blank row added just before the row that was at index: A, B, C with index
    ''' 1 becomes A, blank, B, C. A negative index matches no position, so the table is rebuilt with
    ''' no row added.
    ''' </summary>
    Public Sub InsertRowAt(ByVal index As Integer)
        If index >= X.Rows.Count Then
            X.Rows.Add(X.NewRow())
        Else
            Dim newDataTable As DataTable = X.Copy()
            Dim i As Integer
            X.Clear()

            For i = 0 To newDataTable.Rows.Count - 1

                If i = index Then
                    X.Rows.Add(X.NewRow())
                End If
                X.ImportRow(newDataTable.Rows(i))
            Next
        End If
    End Sub

    ''' <summary>
    ''' The first call creates HiCol - LoCol + 1 Object columns and HiRow - LoRow + 1 rows; for
    ''' example, Redim(0, 4, 1, 2) gives 5 rows and 2 columns. Later calls must repeat the same
    ''' column bounds and only resize rows.
    ''' </summary>
    Public Sub [Redim](ByVal LoRow As Integer, ByVal HiRow As Integer, ByVal LoCol As Integer, ByVal HiCol As Integer)
        Dim i As Integer
        Dim Column As DataColumn
        Dim j As Integer

        If LoCol > HiCol Then
            Throw New ArgumentException("Redim Error: LoCol > HiCol - Locol:" & LoCol & " Hicol:" & HiCol)
        End If

        If Not bDim Then
            bDim = True
            Me.LoCol = LoCol
            Me.LoRow = LoRow
            For i = LoCol To HiCol
                Column = New DataColumn
                Column.DataType = GetType(Object)
                X.Columns.Add(Column)
            Next i
            For j = LoRow To HiRow
                X.Rows.Add(X.NewRow())
            Next j
        Else
            If LoCol <> Me.LoCol Then Throw New ArgumentException("Redim Error: LoColumn cannot be changed - old:" & Me.LoCol & " new:" & LoCol)
            ' The current upper column bound is derived from the offset and the column count; for
            ' example, LoCol 1 with 3 columns gives 3.
            Dim OldHiCol As Integer = Me.LoCol + X.Columns.Count - 1
            If HiCol <> OldHiCol Then Throw New ArgumentException("Redim Error: HiColumn cannot be changed - old:" & OldHiCol & " new:" & HiCol)
            ' HiRow below LoRow empties the array by clearing every row.
            If HiRow < LoRow Then
                LoRow = 0
                Me.Clear()
            Else
                ' Existing rows keep their table positions, so changing LoRow shifts which index
                ' reaches them. Going from LoRow 1 to 0, the cell that was Value(1, c) becomes
                ' Value(0, c).
                Me.NumberOfRows = HiRow - LoRow + 1
                Me.LoRow = LoRow
            End If

        End If
    End Sub

    Public ReadOnly Property UpperBound(ByVal nDim As Integer) As Integer
        Get
            Dim r As Integer
            Select Case nDim
                Case 1
                    ' With no rows this returns LoRow - 1; for example, LoRow 1 gives 0.
                    r = LoRow + X.Rows.Count - 1
                Case 2
                    r = LoCol + X.Columns.Count - 1
                Case Else
                    Throw New ArgumentException("Value not supported : nDim=" & nDim)
            End Select
            Return r
        End Get
    End Property

    Public ReadOnly Property LowerBound(ByVal nDim As Integer) As Integer
        Get
            Dim r As Integer
            Select Case nDim
                Case 1
                    r = LoRow
                Case 2
                    r = LoCol
                Case Else
                    Throw New ArgumentException("Value not supported : nDim=" & nDim)
            End Select
            Return r
        End Get
    End Property

    ''' <summary>
    ''' Only dimension 1 (rows) is supported, so any other nDim throws.
    ''' </summary>
    Public Sub Delete(ByVal nDim As Integer, ByVal index As Integer)
        If nDim <> 1 Then Throw New ArgumentException("Value not supported : nDim=" & nDim)
        Me.RemoveRowAt(index)
    End Sub

    Public Sub Insert(ByVal nDim As Integer, ByVal index As Integer)
        If nDim <> 1 Then Throw New ArgumentException("Value not supported : nDim=" & nDim)
        Me.InsertRowAt(index)
    End Sub
End Class
