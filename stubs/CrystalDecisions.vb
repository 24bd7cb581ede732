' Stand-in for the Crystal Reports engine and viewer (CrystalDecisions.*): the declarations GUI
' calls. A report engine is a renderer and is not rebuilt here.
Namespace CrystalDecisions.Shared

    Public Enum ConnectionInfoType
        MDB
        SQL
    End Enum

    Public Enum ReportObjectKind
        TextObject
        SubreportObject
    End Enum

    Public Enum SortFieldType
        RecordSortField
        GroupSortField
    End Enum

    Public Enum SortDirection
        AscendingOrder
        DescendingOrder
    End Enum

    Public Enum ExportDestinationType
        DiskFile
    End Enum

    Public Enum ExportFormatType
        PortableDocFormat
    End Enum

    Public Class ConnectionInfo
        Public ServerName As String = ""
        Public DatabaseName As String = ""
        Public UserID As String = ""
        Public Password As String = ""
        Public [Type] As ConnectionInfoType
        Public AllowCustomConnection As Boolean
    End Class

    Public Class TableLogOnInfo
        Public ConnectionInfo As New ConnectionInfo
    End Class

    Public Class PageMargins
        Public leftMargin As Integer
        Public topMargin As Integer
        Public rightMargin As Integer
        Public bottomMargin As Integer
    End Class

    Public Class PdfRtfWordFormatOptions
        Public UsePageRange As Boolean
    End Class

    Public Class DiskFileDestinationOptions
        Public DiskFileName As String
    End Class

    Public Class ExportOptions
        Public ExportFormatOptions As Object
        Public ExportDestinationOptions As Object
        Public ExportDestinationType As ExportDestinationType
        Public ExportFormatType As ExportFormatType

        Public Shared Function CreatePdfRtfWordFormatOptions() As PdfRtfWordFormatOptions
            Return New PdfRtfWordFormatOptions
        End Function

        Public Shared Function CreateDiskFileDestinationOptions() As DiskFileDestinationOptions
            Return New DiskFileDestinationOptions
        End Function
    End Class

    Public Class ParameterDiscreteValue
        Public Value As Object
    End Class

    Public Class ParameterField
        Public Name As String = ""
        Public CurrentValues As New List(Of ParameterDiscreteValue)
    End Class

    Public Class ParameterFields
        Inherits List(Of ParameterField)
    End Class

End Namespace

Namespace CrystalDecisions.CrystalReports.Engine

    Public Class FieldDefinition
        Public Name As String = ""
    End Class

    Public Class DatabaseFieldDefinition
        Inherits FieldDefinition
    End Class

    Public Class FormulaFieldDefinition
        Inherits FieldDefinition
        Public Text As String = ""
    End Class

    Public Class FormulaFieldDefinitions
        Inherits List(Of FormulaFieldDefinition)

        Default Public Overloads ReadOnly Property Item(ByVal name As String) As FormulaFieldDefinition
            Get
                Return Find(Function(f) String.Compare(f.Name, name, True) = 0)
            End Get
        End Property
    End Class

    Public Class SortField
        Public Field As FieldDefinition
        Public SortType As CrystalDecisions.Shared.SortFieldType
        Public SortDirection As CrystalDecisions.Shared.SortDirection
    End Class

    Public Class SortFields
        Inherits List(Of SortField)

        Public Sub Reset()
        End Sub
    End Class

    Public Class DataDefinition
        Public ReadOnly SortFields As New SortFields
        Public ReadOnly FormulaFields As New FormulaFieldDefinitions
    End Class

    Public Class Table
        Public Name As String = ""
        Public ReadOnly Fields As New List(Of DatabaseFieldDefinition)
        Public ReadOnly LogOnInfo As New CrystalDecisions.Shared.TableLogOnInfo

        Public Sub ApplyLogOnInfo(ByVal info As CrystalDecisions.Shared.TableLogOnInfo)
        End Sub
    End Class

    Public Class Tables
        Inherits List(Of Table)
    End Class

    Public Class Database
        Public ReadOnly Tables As New Tables
    End Class

    Public Class ReportObject
        Public Name As String = ""
        Public Kind As CrystalDecisions.Shared.ReportObjectKind
    End Class

    Public Class TextObject
        Inherits ReportObject
        Public Text As String = ""
    End Class

    Public Class SubreportObject
        Inherits ReportObject
        Public SubreportName As String = ""

        Public Function OpenSubreport(ByVal name As String) As ReportDocument
            Return Nothing
        End Function
    End Class

    Public Class ReportObjects
        Inherits List(Of ReportObject)
    End Class

    Public Class Section
        Public ReadOnly ReportObjects As New ReportObjects
    End Class

    Public Class Sections
        Inherits List(Of Section)
    End Class

    Public Class ReportDefinition
        Public ReadOnly Sections As New Sections
    End Class

    Public Class SummaryInfo
        Public ReportTitle As String = ""
    End Class

    Public Class PrintOptions
        Public PrinterName As String = ""
        Public PageMargins As New CrystalDecisions.Shared.PageMargins

        Public Sub ApplyPageMargins(ByVal pm As CrystalDecisions.Shared.PageMargins)
            PageMargins = pm
        End Sub
    End Class

    Public Class ReportDocument
        Implements IDisposable

        Public Name As String = ""
        Public RecordSelectionFormula As String = ""
        Public ReadOnly PrintOptions As New PrintOptions
        Public ReadOnly SummaryInfo As New SummaryInfo
        Public ReadOnly Database As New Database
        Public ReadOnly ReportDefinition As New ReportDefinition
        Public ReadOnly DataDefinition As New DataDefinition

        Public Sub Load(ByVal file As String)
        End Sub

        Public Sub Export(ByVal opts As CrystalDecisions.Shared.ExportOptions)
        End Sub

        Public Sub SetParameterValue(ByVal index As Integer, ByVal value As Object)
        End Sub

        Public Sub PrintToPrinter(ByVal copies As Integer, ByVal collated As Boolean, ByVal startPage As Integer, ByVal endPage As Integer)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace

Namespace CrystalDecisions.Windows.Forms

    Public Enum ToolPanelViewType
        None
    End Enum

    Public Class NavigateEventArgs
        Inherits EventArgs
        Public NewPageNumber As Integer
    End Class

    Public Delegate Sub NavigateEventHandler(ByVal source As Object, ByVal e As NavigateEventArgs)

    Public Class CrystalReportViewer
        Inherits System.Windows.Forms.UserControl

        Public Event Navigate As NavigateEventHandler

        Public ActiveViewIndex As Integer
        Public DisplayStatusBar As Boolean
        Public DisplayToolbar As Boolean
        Public SelectionFormula As String = ""
        Public ShowGroupTreeButton As Boolean
        Public ToolPanelView As ToolPanelViewType
        Public ViewTimeSelectionFormula As String = ""
        Public EnableDrillDown As Boolean
        Public ReportSource As Object
        Public ReadOnly ParameterFieldInfo As New CrystalDecisions.Shared.ParameterFields

        Public Sub Zoom(ByVal percent As Integer)
        End Sub

        Public Sub ShowFirstPage()
        End Sub

        Public Sub ShowLastPage()
        End Sub

        Public Sub ShowNextPage()
        End Sub

        Public Sub ShowPreviousPage()
        End Sub

        Public Sub ShowNthPage(ByVal page As Integer)
        End Sub

        Public Function SearchForText(ByVal text As String) As Boolean
            Return False
        End Function

        Public Sub ExportReport()
        End Sub

        Public Sub PrintReport()
        End Sub
    End Class

End Namespace
