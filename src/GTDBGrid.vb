' Runs a read-only C1 TrueDBGrid list filled from an ODBC query. It also provides shared styling
' helpers and a per-column setter object. Init stores the DSN, applies style and selection
' options, then calls Refresh. Refresh runs Req with the global user's credentials and refills one
' reused DataTable. It then binds the table and clears the selection when the query or row count
' changed. RowCount and that table are the state shared by Refresh, SelectAllRows and Dispose.
Imports System.Net.Mail
Imports System.Data.SqlClient
Imports GSec.GSecProcessing
Imports GDAO.MData
Imports GClientApp.MClientApp.BClientApp
Imports GDeviceApp.MDeviceApp
Imports GFiles.GFilesProcessing

Imports System.Data.Odbc


Imports GBasic.GLinkedList
Imports GBasic.GGBasic
Imports GBasic.GConvert
Imports GBasic.GStringProcessing
Imports System.Drawing.Printing
Imports GDeclaration.Declaration


Public Class GTDBGrid
    Implements IDisposable
    ''' <summary>
    ''' Read only by Init, so it must be set before Init is called.
    ''' </summary>
    Public MultipleSelect As Boolean
    Public DataConnection As String
    ''' <summary>
    ''' Row count from the last Refresh, used to detect a changed result and to bound SelectAllRows.
    ''' </summary>
    Public RowCount As Integer
    Public FontSize As Integer = 10
    Public List As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    ''' <summary>
    ''' True rebinds through DataSource; False calls SetDataBinding with True as its third argument.
    ''' </summary>
    Public bResetGrid As Boolean = True
    Private mvarReq As String
    Private bReqChanged As Boolean
    ''' <summary>
    ''' One table reused for the grid's lifetime; Refresh clears and refills it rather than
    ''' replacing it.
    ''' </summary>
    Private dt As New DataTable

    Public Sub New()

    End Sub
    Public Sub New(ByVal List As C1.Win.C1TrueDBGrid.C1TrueDBGrid)
        Me.List = List
    End Sub
    Public Property Req() As String
        Get
            Req = mvarReq
        End Get
        Set(ByVal Value As String)
            ' Only a different query marks a change, which is what clears the selection on the
            ' next Refresh; setting the same query again keeps the mark.
            bReqChanged = bReqChanged Or Value <> mvarReq
            mvarReq = Value

        End Set
    End Property
    ''' <summary>
    ''' Picks 8 points for reduced size and 10 otherwise, then calls the private Integer overload.
    ''' </summary>
    Public Shared Sub SetStandardStyle(ByVal [TGrid] As C1.Win.C1TrueDBGrid.C1TrueDBGrid, Optional ByVal bReducedSize As Boolean = False)
        Dim _FontSize As Integer
        If bReducedSize Then
            _FontSize = 8
        Else
            _FontSize = 10
        End If
        GTDBGrid.SetStandardStyle(TGrid, _FontSize)
    End Sub

    ''' <summary>
    ''' Headings use bold Tahoma and cells use Courier New. Selected and highlighted rows take the
    ''' system highlight colors, so they follow the user's theme.
    ''' </summary>
    Private Shared Sub SetStandardStyle(ByVal [TGrid] As C1.Win.C1TrueDBGrid.C1TrueDBGrid, ByVal FontSize As Integer)
        SetFlatStyle(TGrid)
        Dim HeadFont As New Font("Tahoma", FontSize, FontStyle.Bold)
        Dim Font As New Font("Courier New", FontSize, FontStyle.Regular)
        With [TGrid]
            .ExtendRightColumn = True
            With .HeadingStyle
                .Font = HeadFont
            End With
            .Font = Font
            With .SelectedStyle
                .Font = Font
                .ForeColor = SystemColors.HighlightText
                .BackColor = SystemColors.Highlight
            End With
            With .HighLightRowStyle
                .Font = Font
                .ForeColor = SystemColors.HighlightText
                .BackColor = SystemColors.Highlight
            End With
            .RowHeight = 0
        End With
    End Sub

    Public Shared Sub SetFlatStyle(TGrid As C1.Win.C1TrueDBGrid.C1TrueDBGrid)
        If TGrid Is Nothing = False Then
            If IsWindows10OrGreater Then
                TGrid.FlatStyle = C1.Win.C1TrueDBGrid.FlatModeEnum.Standard
            Else
                TGrid.FlatStyle = C1.Win.C1TrueDBGrid.FlatModeEnum.System
            End If
        End If
    End Sub

    ''' <summary>
    ''' True for version 6.2 and above. For example, 6.1 gives False, while 6.2 and 10.0 give True.
    ''' </summary>
    Private Shared ReadOnly Property IsWindows10OrGreater As Boolean
        Get
            Return (Environment.OSVersion.Version.Major = 6 And Environment.OSVersion.Version.Minor >= 2) _
                Or (Environment.OSVersion.Version.Major > 6)
        End Get

    End Property
    ''' <summary>
    ''' Refresh exits at once when Req is empty, so Req must be set before Init for the grid to
    ''' load.
    ''' </summary>
    Public Sub Init(ByVal DSN As String)
        DataConnection = DSN
        SetStandardStyle(List, FontSize)
        List.HeadingStyle.HorizontalAlignment =
            C1.Win.C1TrueDBGrid.AlignHorzEnum.Center
        List.MarqueeStyle =
            C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow
        If MultipleSelect Then
            List.MultiSelect =
                C1.Win.C1TrueDBGrid.MultiSelectEnum.Simple
        Else
            List.MultiSelect =
                C1.Win.C1TrueDBGrid.MultiSelectEnum.None
        End If

        List.AllowRowSelect = MultipleSelect
        List.RecordSelectors = MultipleSelect
        List.AllowSort = False
        List.AllowColSelect = False
        List.AllowColMove = False
        List.AllowFilter = False
        List.AllowColSelect = False
        List.AllowRowSizing =
            C1.Win.C1TrueDBGrid.RowSizingEnum.None
        List.AllowUpdate = False
        List.Splits.Item(0).AllowHorizontalSizing = False
        Refresh()
    End Sub
    Public Sub Init(ByVal DSN As String, ByVal not_used1 As Integer, ByVal not_used2 As System.Double)
        Init(DSN)
    End Sub
    ''' <summary>
    ''' Selects bookmarks 0 to RowCount-1; before any Refresh, RowCount is 0 and nothing is
    ''' selected.
    ''' </summary>
    Public Sub SelectAllRows()
        Dim i As Integer
        List.SelectedRows.Clear()
        For i = 0 To RowCount - 1
            List.SelectedRows.Add(i)
        Next i
    End Sub
    Public Sub Refresh()
        If mvarReq = "" Then
            Exit Sub
        End If

        ' A CommandTimeout of zero lets the query run with no time limit.
        Dim adapter As New OdbcDataAdapter(mvarReq, "DSN=" + DataConnection + ";UID=" + UpgradeSupport.GBasicGBGlobal_definst.GB.UserName + ";PWD=" + UpgradeSupport.GBasicGBGlobal_definst.GB.Password)
        adapter.SelectCommand.CommandTimeout = 0


        ' Clearing first keeps rows from accumulating across refreshes.
        dt.Clear()
        adapter.Fill(dt)
        adapter.Dispose()
        If bResetGrid Then
            List.DataSource = dt 'here is the fill of the list
        Else
            List.SetDataBinding(dt, "", True)

        End If

        ' With the same query, going from 12 to 15 rows clears the selection, while staying at 12
        ' keeps it. Any change of query clears it regardless of the count.
        If bReqChanged = True Or dt.Rows.Count <> RowCount Then
            List.SelectedRows.Clear()
        End If
        bReqChanged = False
        RowCount = dt.Rows.Count()

    End Sub
    ''' <summary>
    ''' Keys are the bookmark text, which keeps each row once. The current row is added when valid
    ''' and not already selected. For example, selected 2 and 5 with the current row 7 give 2, 5, 7,
    ''' while a current row of 5 gives 2, 5.
    ''' </summary>
    Public Shared Function GetSelBookmarks(ByVal TGrid As C1.Win.C1TrueDBGrid.C1TrueDBGrid) As Collection
        Dim bks As New Collection
        Dim bk As Integer
        For Each bk In TGrid.SelectedRows
            bks.Add(bk, bk.ToString)
        Next
        If TGrid.Bookmark >= 0 AndAlso TGrid.SelectedRows.IndexOf(TGrid.Bookmark) < 0 Then
            bks.Add(TGrid.Bookmark, TGrid.Bookmark.ToString)
        End If
        Return bks
    End Function

    Public ReadOnly Property SelBookmarks() As Collection
        Get
            Return GetSelBookmarks(List)
        End Get
    End Property

    Public Shared Function IsDateEmpty(ByVal text As String) As Boolean
        IsDateEmpty = (text = "__/__/____")
    End Function
    Public Function MapColumn(ByVal nColumn As Integer) As GMapColumn
        Return New GMapColumn(List, nColumn)
    End Function
    ''' <summary>
    ''' Only the table is released; the grid is not. A second call does nothing because dt is then
    ''' Nothing.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If dt IsNot Nothing Then
            Try
                dt.Dispose()
            Catch
            End Try
            dt = Nothing
        End If
    End Sub

End Class
''' <summary>
''' Write-only setters for one column, addressed by index both in Columns and in the first split's
''' display columns.
''' </summary>
Public Class GMapColumn
    Private List As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Private nColumn As Integer
    Friend Sub New(ByVal MyList As C1.Win.C1TrueDBGrid.C1TrueDBGrid, ByVal nColumn As Integer)
        List = MyList
        Me.nColumn = nColumn
    End Sub
    Public WriteOnly Property DataField() As String
        Set(ByVal Value As String)
            List.Columns(nColumn).DataField = Value
        End Set
    End Property
    Public WriteOnly Property NumberFormat() As String
        Set(ByVal Value As String)
            List.Columns(nColumn).NumberFormat = Value
        End Set
    End Property
    Public WriteOnly Property Caption() As String
        Set(ByVal Value As String)
            List.Columns(nColumn).Caption = Value
        End Set
    End Property
    Public WriteOnly Property Width() As Integer
        Set(ByVal Value As Integer)

            ' Integer division by 15, as 1500 becomes 100 and 29 becomes 1.
            List.Splits(0).DisplayColumns(nColumn).Width = Value \ 15
        End Set
    End Property
    Public WriteOnly Property Alignment() As Integer
        Set(ByVal Value As Integer)
            List.Splits(0).DisplayColumns(nColumn).Style.HorizontalAlignment = ConvertHorizontalAlignement(Value)
        End Set
    End Property
    Public WriteOnly Property Visible() As Boolean
        Set(ByVal Value As Boolean)
            List.Splits(0).DisplayColumns(nColumn).Visible = Value
        End Set
    End Property
    Public WriteOnly Property HeadBackColor() As System.Drawing.Color
        Set(ByVal Value As System.Drawing.Color)
            List.Splits(0).DisplayColumns(nColumn).HeadingStyle.BackColor = Value
        End Set
    End Property
    Public WriteOnly Property BackColor() As System.Drawing.Color
        Set(ByVal Value As System.Drawing.Color)
            List.Splits(0).DisplayColumns(nColumn).Style.BackColor = Value
        End Set
    End Property
    ''' <summary>
    ''' Maps 0, 1, 2 and 3 to Near, Far, Center and General. Any other value falls through and
    ''' returns the enum's default value.
    ''' </summary>
    Private Function ConvertHorizontalAlignement(ByVal align As Integer) As C1.Win.C1TrueDBGrid.AlignHorzEnum
        Select Case align
            Case 2
                Return C1.Win.C1TrueDBGrid.AlignHorzEnum.Center
            Case 3
                Return C1.Win.C1TrueDBGrid.AlignHorzEnum.General
            Case 0
                Return C1.Win.C1TrueDBGrid.AlignHorzEnum.Near
            Case 1
                Return C1.Win.C1TrueDBGrid.AlignHorzEnum.Far
        End Select
    End Function
End Class
