Imports System.Data.Odbc
Imports C1.Win.C1TrueDBGrid
Imports GUI

''' <summary>
''' GTDBGrid, GDBList and GXArray on a shown form, reading the table Article (Code, Label, Price)
''' of the DSN GUITest that scripts/setup.sh makes with the rows A1 Apple, B2 Banana, C3 Cherry.
''' </summary>
Public Class DataBindingTests
    Implements IDisposable
    Private Const DSN As String = "GUITest"
    ''' <summary>
    ''' Ordering by Code puts A1, B2 and C3 at rows 0 to 2 and an added D4 at row 3. The tests read
    ''' cells by these positions.
    ''' </summary>
    Private Const Req As String = "SELECT Code, Label, Price FROM Article ORDER BY Code"
    ''' <summary>
    ''' xUnit builds a new instance of the class for each test, so each test gets its own form, and
    ''' Dispose closes it afterwards.
    ''' </summary>
    Private ReadOnly Frm As New Form With {.Width = 500, .Height = 250}
    ''' <summary>
    ''' AddDate sets this so that Dispose deletes the added row and the next test again finds only
    ''' the three rows.
    ''' </summary>
    Private Added As Boolean

    Public Sub Dispose() Implements IDisposable.Dispose
        Frm.Close()
        If Added Then Sql("DELETE FROM Article WHERE Code = ?", "D4")
    End Sub

    ''' <summary> Runs sql on the DSN with the values as parameters. </summary>
    Private Sub Sql(ByVal text As String, ByVal ParamArray values() As Object)
        ' ODBC binds the ? markers by position, so the parameters go unnamed and the values must
        ' come in the same order as the markers in text.
        Using cn As New OdbcConnection("DSN=" & DSN), cmd As New OdbcCommand(text, cn)
            For Each v As Object In values
                cmd.Parameters.AddWithValue("", v)
            Next
            cn.Open()
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Private Sub AddDate()
        ' This is set before the insert, so Dispose still tries the delete if the insert throws.
        Added = True
        Sql("INSERT INTO Article (Code, Label, Price) VALUES (?, ?, ?)", "D4", "Date", 2.25)
    End Sub

    ''' <summary> A grid on the shown form with a column for each field, as a form designer makes it. </summary>
    Private Function ShownGrid(ByVal ParamArray fields() As String) As C1TrueDBGrid
        Dim g As New C1TrueDBGrid With {.Dock = DockStyle.Fill}
        For Each f As String In fields
            g.Columns.Add(New C1DataColumn With {.DataField = f, .Caption = f})
        Next
        Frm.Controls.Add(g)
        ' Showing the form and handling its pending messages lets the grid lay out before a test
        ' reads its rows or cells.
        Frm.Show()
        Application.DoEvents()
        Return g
    End Function

    ''' <summary>
    ''' FormattedValue gives the cell as displayed, after any NumberFormat. Passing a C1TrueDBGrid
    ''' works because that grid is a DataGridView.
    ''' </summary>
    Private Shared Function Shown(ByVal g As DataGridView, ByVal row As Integer, ByVal col As Integer) As Object
        Return g.Rows(row).Cells(col).FormattedValue
    End Function

    ''' <summary>
    ''' SelBookmarks holds row indexes as Integer items, and any other item would make Cast throw
    ''' InvalidCastException.
    ''' </summary>
    Private Shared Function Keys(ByVal c As Collection) As Integer()
        Return c.Cast(Of Integer).ToArray()
    End Function

    <Fact>
    Public Sub GTDBGrid_shows_the_query_rows_refreshes_and_gives_the_selected_rows()
        Dim g As C1TrueDBGrid = ShownGrid("Code", "Label", "Price")
        Dim gt As New GTDBGrid(g) With {.MultipleSelect = True, .FontSize = 8, .Req = Req}
        gt.Init(DSN)
        ' A count of three means the grid shows no extra empty row for new entries.
        Assert.Equal(3, g.Rows.Count)
        Assert.Equal({"A1", "Banana", "3"}, {Shown(g, 0, 0), Shown(g, 1, 1), Shown(g, 2, 2)})
        Assert.Equal(8, CInt(g.Font.Size))
        ' With MultipleSelect set, row headers are expected to be visible.
        Assert.True(g.RowHeadersVisible)
        AddDate()
        ' Refresh runs Req again, so the row inserted by AddDate appears as row 3, after C3.
        gt.Refresh()
        Assert.Equal({"D4", "Date"}, {Shown(g, 3, 0), Shown(g, 3, 1)})
        gt.SelectAllRows()
        ' SelectAllRows selects the four rows both in the grid and in SelBookmarks, in row order.
        Assert.Equal({0, 1, 2, 3}, Keys(gt.SelBookmarks))
        Assert.True(g.Rows(3).Selected)
        gt.Dispose()
    End Sub

    <Fact>
    Public Sub GTDBGrid_Refresh_clears_the_selection_only_for_a_new_query_or_row_count()
        Dim g As C1TrueDBGrid = ShownGrid("Code")
        Dim gt As New GTDBGrid(g) With {.MultipleSelect = True, .Req = Req}
        gt.Init(DSN, 0, 0)
        g.SelectedRows.Add(1)
        ' Assigning the same query text does not count as a new query, so the selection of row 1
        ' survives the Refresh.
        gt.Req = Req
        gt.Refresh()
        Assert.Equal({1}, g.SelectedRows.ToArray())
        Assert.True(g.Rows(1).Selected)
        AddDate()
        ' The fourth row changes the row count, and that clears the selection.
        gt.Refresh()
        Assert.Empty(g.SelectedRows)
        g.SelectedRows.Add(1)
        ' A new query text clears the selection even though the count stays at four. In descending
        ' order D4 comes first.
        gt.Req = Req & " DESC"
        gt.Refresh()
        Assert.Empty(g.SelectedRows)
        Assert.Equal("D4", Shown(g, 0, 0))
    End Sub

    <Fact>
    Public Sub SelBookmarks_adds_the_current_row_once()
        Dim g As C1TrueDBGrid = ShownGrid("Code")
        Dim gt As New GTDBGrid(g) With {.Req = Req}
        ' Before Init there is no current row to add, so the collection is empty.
        Assert.Empty(gt.SelBookmarks)
        gt.Init(DSN)
        g.CurrentCell = g.Rows(1).Cells(0)
        ' With no row selected, only the current row 1 is given.
        Assert.Equal({1}, Keys(gt.SelBookmarks))
        g.SelectedRows.Add(2)
        g.SelectedRows.Add(1)
        ' Selected rows come in the order they were selected. The current row 1 is already among
        ' them, so it is not added a second time.
        Assert.Equal({2, 1}, Keys(gt.SelBookmarks))
    End Sub

    <Fact>
    Public Sub MapColumn_sets_caption_width_in_twips_alignment_visibility_and_colours()
        Dim g As C1TrueDBGrid = ShownGrid("Code", "Label", "Price")
        Dim gt As New GTDBGrid(g) With {.Req = Req}
        gt.Init(DSN)
        Dim aligns As New List(Of DataGridViewContentAlignment)
        ' Alignment codes 0 to 3 map to middle left, middle right, middle centre and NotSet.
        For code As Integer = 0 To 3
            gt.MapColumn(2).Alignment = code
            ' The cast reaches the DataGridView column collection, because the grid's own Columns
            ' gives C1DataColumn items.
            aligns.Add(CType(g, DataGridView).Columns(2).DefaultCellStyle.Alignment)
        Next
        Assert.Equal(New DataGridViewContentAlignment() {DataGridViewContentAlignment.MiddleLeft, DataGridViewContentAlignment.MiddleRight,
                      DataGridViewContentAlignment.MiddleCenter, DataGridViewContentAlignment.NotSet}, aligns.ToArray())
        With gt.MapColumn(1)
            .Caption = "Article"
            ' 1514 twips at 15 twips a pixel (96 dpi) is 100.93 pixels. The expected width is 100,
            ' so the fraction is dropped.
            .Width = 1514
            .HeadBackColor = Color.Yellow
            .BackColor = Color.LightBlue
        End With
        gt.MapColumn(0).Visible = False
        gt.MapColumn(2).NumberFormat = "0.00"
        Dim c As DataGridViewColumn = CType(g, DataGridView).Columns(1)
        Assert.Equal({"Article", "100"}, {c.HeaderText, c.Width.ToString})
        Assert.Equal({Color.Yellow, Color.LightBlue}, {c.HeaderCell.Style.BackColor, c.DefaultCellStyle.BackColor})
        Assert.False(CType(g, DataGridView).Columns(0).Visible)
        ' Banana's price is shown through the column's NumberFormat of 0.00.
        Assert.Equal("0.75", Shown(g, 1, 2))
    End Sub

    <Fact>
    Public Sub IsDateEmpty_is_true_for_the_blank_date_mask_only()
        ' Only the mask left blank counts as empty. An empty string does not count as a blank
        ' date.
        Assert.True(GTDBGrid.IsDateEmpty("__/__/____"))
        Assert.False(GTDBGrid.IsDateEmpty("01/02/2024"))
        Assert.False(GTDBGrid.IsDateEmpty(""))
    End Sub

    <Fact>
    Public Sub GDBList_shows_ListField_gives_BoundColumn_and_refreshes()
        Dim lst As New ListBox With {.Dock = DockStyle.Fill}
        Frm.Controls.Add(lst)
        Frm.Show()
        ' Label is the text shown in the list and Code is the value given back, so index 1 shows
        ' Banana and gives B2.
        Dim dl As New GDBList(lst, DSN, Req, "Label", "Code")
        Assert.Equal({"Apple", "Banana", "Cherry"}, lst.Items.Cast(Of Object).Select(Function(i) lst.GetItemText(i)))
        lst.SelectedIndex = 1
        Assert.Equal("B2", lst.SelectedValue)
        AddDate()
        ' Refresh reruns the query, so D4 appears as the fourth item with its own Code as its
        ' value.
        dl.Refresh()
        Assert.Equal("Date", lst.GetItemText(lst.Items(3)))
        lst.SelectedIndex = 3
        Assert.Equal("D4", lst.SelectedValue)
    End Sub

    <Fact>
    Public Sub GXArray_BindToGrid_shows_the_cells_and_creates_check_box_columns_as_Boolean()
        Dim g As C1TrueDBGrid = ShownGrid("", "")
        Dim x As New GXArray
        ' Cell (1,1) is expected in grid row 0, column 0 and cell (2,2) in row 1, column 1, so the
        ' grid starts at the array's lower bounds.
        x.Redim(1, 2, 1, 2)
        x(1, 1) = "top"
        x(2, 2) = "end"
        x.BindToGrid(g)
        Assert.Equal({"top", "end"}, {Shown(g, 0, 0), Shown(g, 1, 1)})

        ' The first grid is removed so that the second one fills the form alone.
        Frm.Controls.Clear()
        g = ShownGrid("", "")
        g.Columns(1).ValueItems.Presentation = PresentationEnum.CheckBox
        x = New GXArray
        ' The array is bound before any row exists, and setting NumberOfRows afterwards adds the
        ' row to the grid.
        x.BindToGrid(g, True)
        x.NumberOfRows = 1
        x(0, 0) = "1"
        ' In the check box column the text True is stored as a Boolean, while "1" in an ordinary
        ' column stays a String.
        x(0, 1) = "True"
        Assert.IsType(Of String)(x(0, 0))
        Assert.IsType(Of Boolean)(x(0, 1))
        Assert.IsType(Of DataGridViewCheckBoxCell)(g.Rows(0).Cells(1))
        Assert.Equal(True, g.Rows(0).Cells(1).Value)
    End Sub
End Class
