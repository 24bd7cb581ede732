' Stand-in for ComponentOne's True DBGrid (C1.Win.C1TrueDBGrid), written from what GUI calls: a
' Windows Forms DataGridView showing the columns its caller defines (C1DataColumn, added before
' binding as a form designer does) by DataField, with split 0's display columns, the styles, and
' SelectedRows as a list of row numbers that outlives a reload of the bound table.
Namespace C1.Win.C1TrueDBGrid

    Public Enum AlignHorzEnum
        General
        Near
        Center
        Far
    End Enum

    Public Enum PresentationEnum
        Normal
        CheckBox
    End Enum

    Public Enum FlatModeEnum
        Standard
        System
    End Enum

    Public Enum MarqueeEnum
        HighlightRow
    End Enum

    Public Enum MultiSelectEnum
        None
        Simple
    End Enum

    Public Enum RowSizingEnum
        None
    End Enum

    ''' <summary> A part of the grid's layout; Changed shows a change on the grid that owns it. </summary>
    Public MustInherit Class GridPart
        Friend Changed As Action

        Protected Sub Change()
            If Changed IsNot Nothing Then Changed()
        End Sub
    End Class

    ''' <summary> Font, colours and alignment; those left unset are inherited. </summary>
    Public Class Style
        Inherits GridPart
        Private _Font As Font
        Private _ForeColor, _BackColor As Color
        Private _HorizontalAlignment As AlignHorzEnum
        Private Shared ReadOnly Alignments() As DataGridViewContentAlignment = {DataGridViewContentAlignment.NotSet,
            DataGridViewContentAlignment.MiddleLeft, DataGridViewContentAlignment.MiddleCenter, DataGridViewContentAlignment.MiddleRight}

        Public WriteOnly Property Font As Font
            Set(ByVal value As Font)
                _Font = value
                Change()
            End Set
        End Property

        Public WriteOnly Property ForeColor As Color
            Set(ByVal value As Color)
                _ForeColor = value
                Change()
            End Set
        End Property

        Public WriteOnly Property BackColor As Color
            Set(ByVal value As Color)
                _BackColor = value
                Change()
            End Set
        End Property

        Public WriteOnly Property HorizontalAlignment As AlignHorzEnum
            Set(ByVal value As AlignHorzEnum)
                _HorizontalAlignment = value
                Change()
            End Set
        End Property

        ''' <summary> Copies what is set onto cs, the colours onto its selection colours if selection. </summary>
        Friend Sub ApplyTo(ByVal cs As DataGridViewCellStyle, Optional ByVal selection As Boolean = False)
            If _Font IsNot Nothing Then cs.Font = _Font
            If selection Then
                If Not _ForeColor.IsEmpty Then cs.SelectionForeColor = _ForeColor
                If Not _BackColor.IsEmpty Then cs.SelectionBackColor = _BackColor
            Else
                If Not _ForeColor.IsEmpty Then cs.ForeColor = _ForeColor
                If Not _BackColor.IsEmpty Then cs.BackColor = _BackColor
                cs.Alignment = Alignments(_HorizontalAlignment)
            End If
        End Sub
    End Class

    Public Class ValueItems
        Inherits GridPart
        Private _Presentation As PresentationEnum

        ''' <summary> CheckBox shows the column's values as check boxes. </summary>
        Public Property Presentation As PresentationEnum
            Get
                Return _Presentation
            End Get
            Set(ByVal value As PresentationEnum)
                _Presentation = value
                Change()
            End Set
        End Property
    End Class

    ''' <summary> A column of the grid: the field of the bound table it shows, and how. </summary>
    Public Class C1DataColumn
        Inherits GridPart
        Private _DataField As String = ""
        Private _Caption As String = ""
        Private _NumberFormat As String = ""
        Public ReadOnly ValueItems As New ValueItems With {.Changed = AddressOf Change}

        Public Property DataField As String
            Get
                Return _DataField
            End Get
            Set(ByVal value As String)
                _DataField = value
                Change()
            End Set
        End Property

        Public Property Caption As String
            Get
                Return _Caption
            End Get
            Set(ByVal value As String)
                _Caption = value
                Change()
            End Set
        End Property

        ''' <summary> A .NET format string for the column's values. </summary>
        Public Property NumberFormat As String
            Get
                Return _NumberFormat
            End Get
            Set(ByVal value As String)
                _NumberFormat = value
                Change()
            End Set
        End Property
    End Class

    ''' <summary> The grid's columns; adding one gives split 0 its display column. </summary>
    Public Class C1DataColumnCollection
        Inherits ObjectModel.Collection(Of C1DataColumn)
        Private ReadOnly Grid As C1TrueDBGrid

        Friend Sub New(ByVal grid As C1TrueDBGrid)
            Me.Grid = grid
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As C1DataColumn)
            item.Changed = AddressOf Grid.ShowColumns
            Grid.Splits(0).DisplayColumns.Insert(index, New C1DisplayColumn(Grid))
            MyBase.InsertItem(index, item)
            Grid.ShowColumns()
        End Sub
    End Class

    ''' <summary> How a split shows a column; Width is in pixels. </summary>
    Public Class C1DisplayColumn
        Inherits GridPart
        Private _Width As Integer
        Private _Visible As Boolean = True
        Public ReadOnly Style, HeadingStyle As New Style

        Friend Sub New(ByVal grid As C1TrueDBGrid)
            Changed = AddressOf grid.ShowColumns
            Style.Changed = Changed
            HeadingStyle.Changed = Changed
        End Sub

        Public Property Width As Integer
            Get
                Return _Width
            End Get
            Set(ByVal value As Integer)
                _Width = value
                Change()
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return _Visible
            End Get
            Set(ByVal value As Boolean)
                _Visible = value
                Change()
            End Set
        End Property
    End Class

    Public Class Split
        Private ReadOnly Grid As C1TrueDBGrid
        Public ReadOnly DisplayColumns As New List(Of C1DisplayColumn)

        Friend Sub New(ByVal grid As C1TrueDBGrid)
            Me.Grid = grid
        End Sub

        ''' <summary> Whether the user may resize the columns. </summary>
        Public WriteOnly Property AllowHorizontalSizing As Boolean
            Set(ByVal value As Boolean)
                Grid.AllowUserToResizeColumns = value
            End Set
        End Property
    End Class

    ''' <summary> Numbers of the selected rows (bookmarks), shown as selected on the grid. </summary>
    Public Class SelectedRowCollection
        Inherits ObjectModel.Collection(Of Integer)
        Friend Changed As Action

        ''' <summary> Holds rows, without showing them again (they are the grid's own selection). </summary>
        Friend Sub Take(ByVal rows As IEnumerable(Of Integer))
            Items.Clear()
            For Each r As Integer In rows
                Items.Add(r)
            Next
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As Integer)
            MyBase.InsertItem(index, item)
            Changed()
        End Sub

        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            Changed()
        End Sub
    End Class

    Public Class C1TrueDBGrid
        Inherits DataGridView

        Public ReadOnly Splits As New List(Of Split)
        Public ReadOnly Shadows Columns As C1DataColumnCollection
        Public ReadOnly Shadows SelectedRows As New SelectedRowCollection With {.Changed = AddressOf ShowSelection}
        Public ReadOnly HeadingStyle, SelectedStyle, HighLightRowStyle As New Style
        ' The grid has no column selection (rows are selected whole) and no filter bar.
        Public AllowColSelect, AllowFilter As Boolean
        ''' <summary> Whether rows the user selects become SelectedRows. </summary>
        Public AllowRowSelect As Boolean
        Private _ExtendRightColumn, _AllowSort As Boolean
        Private BoundList As CurrencyManager

        Public Sub New()
            Splits.Add(New Split(Me))
            Columns = New C1DataColumnCollection(Me)
            For Each s As Style In {HeadingStyle, SelectedStyle, HighLightRowStyle}
                s.Changed = AddressOf ShowColumns
            Next
            AutoGenerateColumns = False
            AllowUserToAddRows = False
            AllowUserToDeleteRows = False
            ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
            FlatStyle = FlatModeEnum.Standard
        End Sub

        ''' <summary> Shows the rows of source (a table) in the columns by DataField. </summary>
        Public Sub SetDataBinding(ByVal source As Object, ByVal member As String, ByVal holdFields As Boolean)
            DataMember = member
            DataSource = source
        End Sub

        ''' <summary> The number of the current row, -1 if none. </summary>
        Public ReadOnly Property Bookmark As Integer
            Get
                Return If(CurrentRow Is Nothing, -1, CurrentRow.Index)
            End Get
        End Property

        ''' <summary> The last visible column takes the grid's remaining width. </summary>
        Public WriteOnly Property ExtendRightColumn As Boolean
            Set(ByVal value As Boolean)
                _ExtendRightColumn = value
                ShowColumns()
            End Set
        End Property

        ''' <summary> Whether a click on a column heading sorts the rows. </summary>
        Public WriteOnly Property AllowSort As Boolean
            Set(ByVal value As Boolean)
                _AllowSort = value
                ShowColumns()
            End Set
        End Property

        ''' <summary> Standard: flat headings in HeadingStyle's colours; System: the system's headings. </summary>
        Public WriteOnly Property FlatStyle As FlatModeEnum
            Set(ByVal value As FlatModeEnum)
                EnableHeadersVisualStyles = value = FlatModeEnum.System
            End Set
        End Property

        ''' <summary> HighlightRow shows the current row selected whole. </summary>
        Public WriteOnly Property MarqueeStyle As MarqueeEnum
            Set(ByVal value As MarqueeEnum)
                SelectionMode = If(value = MarqueeEnum.HighlightRow, DataGridViewSelectionMode.FullRowSelect, DataGridViewSelectionMode.CellSelect)
            End Set
        End Property

        Public Shadows WriteOnly Property MultiSelect As MultiSelectEnum
            Set(ByVal value As MultiSelectEnum)
                MyBase.MultiSelect = value <> MultiSelectEnum.None
            End Set
        End Property

        ''' <summary> Record selectors are the row headers. </summary>
        Public WriteOnly Property RecordSelectors As Boolean
            Set(ByVal value As Boolean)
                RowHeadersVisible = value
            End Set
        End Property

        Public WriteOnly Property AllowColMove As Boolean
            Set(ByVal value As Boolean)
                AllowUserToOrderColumns = value
            End Set
        End Property

        Public WriteOnly Property AllowUpdate As Boolean
            Set(ByVal value As Boolean)
                [ReadOnly] = Not value
            End Set
        End Property

        Public WriteOnly Property AllowRowSizing As RowSizingEnum
            Set(ByVal value As RowSizingEnum)
                AllowUserToResizeRows = value <> RowSizingEnum.None
            End Set
        End Property

        ''' <summary> Height of the rows in pixels; 0 fits them to the grid's font. </summary>
        Public WriteOnly Property RowHeight As Integer
            Set(ByVal value As Integer)
                RowTemplate.Height = If(value > 0, value, Font.Height + 4)
                For Each r As DataGridViewRow In Rows
                    r.Height = RowTemplate.Height
                Next
            End Set
        End Property

        ''' <summary> Shows the columns, their display columns and the styles on the grid. </summary>
        Friend Sub ShowColumns()
            HeadingStyle.ApplyTo(ColumnHeadersDefaultCellStyle)
            SelectedStyle.ApplyTo(DefaultCellStyle, True)
            HighLightRowStyle.ApplyTo(DefaultCellStyle, True)
            Dim last As DataGridViewColumn = Nothing
            For i As Integer = 0 To Columns.Count - 1
                Dim c As C1DataColumn = Columns(i), d As C1DisplayColumn = Splits(0).DisplayColumns(i)
                Dim checkBox As Boolean = c.ValueItems.Presentation = PresentationEnum.CheckBox
                If i >= MyBase.Columns.Count OrElse (TypeOf MyBase.Columns(i) Is DataGridViewCheckBoxColumn) <> checkBox Then
                    If i < MyBase.Columns.Count Then MyBase.Columns.RemoveAt(i)
                    MyBase.Columns.Insert(i, If(checkBox, New DataGridViewCheckBoxColumn, New DataGridViewTextBoxColumn))
                End If
                With MyBase.Columns(i)
                    .DataPropertyName = c.DataField
                    .HeaderText = c.Caption
                    .DefaultCellStyle.Format = c.NumberFormat
                    .SortMode = If(_AllowSort, DataGridViewColumnSortMode.Automatic, DataGridViewColumnSortMode.NotSortable)
                    .AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                    If d.Width > 0 Then .Width = d.Width
                    .Visible = d.Visible
                    d.Style.ApplyTo(.DefaultCellStyle)
                    d.HeadingStyle.ApplyTo(.HeaderCell.Style)
                    If .Visible Then last = MyBase.Columns(i)
                End With
            Next
            If _ExtendRightColumn AndAlso last IsNot Nothing Then last.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        End Sub

        ''' <summary> Shows the rows of SelectedRows, and the current row, as selected. </summary>
        Private Sub ShowSelection()
            For Each r As DataGridViewRow In Rows
                r.Selected = SelectedRows.Contains(r.Index) OrElse r Is CurrentRow
            Next
        End Sub

        ''' <summary> After the grid has shown a change of the bound table, the selection is shown again. </summary>
        Protected Overrides Sub OnDataSourceChanged(ByVal e As EventArgs)
            MyBase.OnDataSourceChanged(e)
            If BoundList IsNot Nothing Then RemoveHandler BoundList.ListChanged, AddressOf ShowSelectionAgain
            BoundList = Nothing
            If DataSource IsNot Nothing AndAlso BindingContext IsNot Nothing Then
                BoundList = CType(BindingContext(DataSource, DataMember), CurrencyManager)
                AddHandler BoundList.ListChanged, AddressOf ShowSelectionAgain
            End If
        End Sub

        Private Sub ShowSelectionAgain(ByVal sender As Object, ByVal e As ComponentModel.ListChangedEventArgs)
            ShowSelection()
        End Sub

        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            TakeSelection()
        End Sub

        Protected Overrides Sub OnKeyUp(ByVal e As KeyEventArgs)
            MyBase.OnKeyUp(e)
            TakeSelection()
        End Sub

        ''' <summary> The rows the user selected become SelectedRows, if AllowRowSelect. </summary>
        Private Sub TakeSelection()
            If Not AllowRowSelect Then Return
            Dim rows As New List(Of Integer)
            For Each r As DataGridViewRow In MyBase.SelectedRows
                rows.Add(r.Index)
            Next
            rows.Sort()
            SelectedRows.Take(rows)
        End Sub
    End Class

End Namespace
