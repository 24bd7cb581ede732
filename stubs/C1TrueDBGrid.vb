' Stand-in for ComponentOne's True DBGrid (C1.Win.C1TrueDBGrid): the declarations GUI calls.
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

    Public Class Style
        Public Font As Font
        Public ForeColor As Color
        Public BackColor As Color
        Public HorizontalAlignment As AlignHorzEnum
    End Class

    Public Class ValueItems
        Public Presentation As PresentationEnum
    End Class

    Public Class C1DataColumn
        Public DataField As String = ""
        Public Caption As String = ""
        Public NumberFormat As String = ""
        Public ReadOnly ValueItems As New ValueItems
    End Class

    Public Class C1DataColumnCollection
        Inherits List(Of C1DataColumn)
    End Class

    Public Class C1DisplayColumn
        Public Width As Integer
        Public Visible As Boolean = True
        Public ReadOnly Style As New Style
        Public ReadOnly HeadingStyle As New Style
    End Class

    Public Class Split
        Public AllowHorizontalSizing As Boolean
        Public ReadOnly DisplayColumns As New List(Of C1DisplayColumn)
    End Class

    Public Class SelectedRowCollection
        Inherits List(Of Integer)
    End Class

    Public Class C1TrueDBGrid
        Inherits DataGridView

        Public ReadOnly Shadows Columns As New C1DataColumnCollection
        Public ReadOnly Splits As New List(Of Split)
        Public ReadOnly SelectedRows As New SelectedRowCollection
        Public ReadOnly HeadingStyle As New Style
        Public ReadOnly SelectedStyle As New Style
        Public ReadOnly HighLightRowStyle As New Style
        Public ExtendRightColumn As Boolean
        Public FlatStyle As FlatModeEnum
        Public MarqueeStyle As MarqueeEnum
        Public MultiSelect As MultiSelectEnum
        Public AllowRowSelect As Boolean
        Public RecordSelectors As Boolean
        Public AllowSort As Boolean
        Public AllowColSelect As Boolean
        Public AllowColMove As Boolean
        Public AllowFilter As Boolean
        Public AllowUpdate As Boolean
        Public AllowRowSizing As RowSizingEnum
        Public RowHeight As Integer
        Public Bookmark As Integer

        Public Sub SetDataBinding(ByVal source As Object, ByVal member As String, ByVal holdFields As Boolean)
            DataSource = source
        End Sub
    End Class

End Namespace
