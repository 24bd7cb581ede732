' Stand-in for the Crystal Reports engine and viewer (CrystalDecisions.*), which cannot be had here.
' A report engine is a renderer and is not rebuilt: this one reads a report definition from a plain
' text file, and renders the report as text that shows what the calling code set on it. Export
' writes that text (whatever the file's name), PrintToPrinter prints it, and CrystalReportViewer
' shows it a page (ReportDocument.LinesPerPage lines) at a time.
'
' Report definition file: one item a line, a keyword and its words; blank lines and lines starting
' with # are skipped. TEXT is everything after the first '='.
'   margins LEFT TOP RIGHT BOTTOM         the report's own page margins
'   formula NAME [= TEXT]                 a formula field and its text
'   table NAME FIELD FIELD ...            a database table and its fields
'   sort record|group TABLE.FIELD [desc]  a record or group sort field, ascending unless desc
'   parameter NAME                        a parameter field
'   section [NAME]                        starts a section of the report
'   text NAME = TEXT                      a text object in the current section
'   subreport NAME                        a subreport object in the current section: the lines
'   end                                   up to its "end" define the subreport (tables, ...)
Imports System.Drawing.Printing
Imports System.IO
Imports System.Text

Namespace CrystalDecisions.Shared

    Public Enum ConnectionInfoType
        SQL
        MDB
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

    Public Structure PageMargins
        Public leftMargin As Integer
        Public topMargin As Integer
        Public rightMargin As Integer
        Public bottomMargin As Integer
    End Structure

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
        ''' <summary> How a report names the field: {Table.Field}. </summary>
        Friend Reference As String = ""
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
        Private ReadOnly Defined As New List(Of SortField)

        Friend Sub Define(ByVal sf As SortField)
            Add(sf)
            Defined.Add(New SortField With {.Field = sf.Field, .SortDirection = sf.SortDirection})
        End Sub

        ''' <summary> Puts each sort field back as the report definition has it. </summary>
        Public Sub Reset()
            For i As Integer = 0 To Count - 1
                Item(i).Field = Defined(i).Field
                Item(i).SortDirection = Defined(i).SortDirection
            Next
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
        ''' <summary> The connection the table uses: the one last applied. </summary>
        Friend Connection As CrystalDecisions.Shared.ConnectionInfo

        Public Sub ApplyLogOnInfo(ByVal info As CrystalDecisions.Shared.TableLogOnInfo)
            Connection = info.ConnectionInfo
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
        Public ReadOnly Kind As CrystalDecisions.Shared.ReportObjectKind

        Friend Sub New(ByVal kind As CrystalDecisions.Shared.ReportObjectKind)
            Me.Kind = kind
        End Sub
    End Class

    Public Class TextObject
        Inherits ReportObject
        Public Text As String = ""

        Friend Sub New()
            MyBase.New(CrystalDecisions.Shared.ReportObjectKind.TextObject)
        End Sub
    End Class

    Public Class SubreportObject
        Inherits ReportObject
        Public SubreportName As String = ""
        Friend Subreport As ReportDocument

        Friend Sub New()
            MyBase.New(CrystalDecisions.Shared.ReportObjectKind.SubreportObject)
        End Sub

        ''' <summary> The subreport of this object, when name is its name; else Nothing. </summary>
        Public Function OpenSubreport(ByVal name As String) As ReportDocument
            If String.Compare(name, SubreportName, True) = 0 Then Return Subreport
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
        Private _PageMargins As CrystalDecisions.Shared.PageMargins

        ''' <summary> A copy of the margins: ApplyPageMargins changes them. </summary>
        Public ReadOnly Property PageMargins() As CrystalDecisions.Shared.PageMargins
            Get
                Return _PageMargins
            End Get
        End Property

        Public Sub ApplyPageMargins(ByVal pm As CrystalDecisions.Shared.PageMargins)
            _PageMargins = pm
        End Sub
    End Class

    Public Class ReportDocument
        Implements IDisposable

        Friend Const LinesPerPage As Integer = 20

        Public Name As String = ""
        Public RecordSelectionFormula As String = ""
        Public ReadOnly PrintOptions As New PrintOptions
        Public ReadOnly SummaryInfo As New SummaryInfo
        Public ReadOnly Database As New Database
        Public ReadOnly ReportDefinition As New ReportDefinition
        Public ReadOnly DataDefinition As New DataDefinition
        Friend ReadOnly ParameterFields As New CrystalDecisions.Shared.ParameterFields

        ''' <summary> Reads a report definition file (format at the top of this file). </summary>
        Public Sub Load(ByVal file As String)
            Read(New Queue(Of String)(IO.File.ReadAllLines(file)))
        End Sub

        Private Sub Read(ByVal lines As Queue(Of String))
            Dim section As Section = Nothing
            Do While lines.Count > 0
                Dim line As String = lines.Dequeue().Trim()
                If line = "" OrElse line.StartsWith("#") Then Continue Do
                Dim w() As String = line.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                Dim text As String = ""
                If line.Contains("=") Then text = line.Substring(line.IndexOf("="c) + 1).Trim()
                Select Case w(0)
                    Case "end"
                        Exit Do
                    Case "margins"
                        PrintOptions.ApplyPageMargins(New CrystalDecisions.Shared.PageMargins With {.leftMargin = CInt(w(1)), .topMargin = CInt(w(2)), .rightMargin = CInt(w(3)), .bottomMargin = CInt(w(4))})
                    Case "formula"
                        DataDefinition.FormulaFields.Add(New FormulaFieldDefinition With {.Name = w(1), .Text = text, .Reference = "{@" & w(1) & "}"})
                    Case "table"
                        Dim t As New Table With {.Name = w(1)}
                        For i As Integer = 2 To w.Length - 1
                            t.Fields.Add(New DatabaseFieldDefinition With {.Name = w(i), .Reference = "{" & w(1) & "." & w(i) & "}"})
                        Next
                        Database.Tables.Add(t)
                    Case "sort"
                        Dim ref As String = "{" & w(2) & "}"
                        Dim field As FieldDefinition = Database.Tables.SelectMany(Function(t) t.Fields).First(Function(f) f.Reference = ref)
                        DataDefinition.SortFields.Define(New SortField With {.Field = field,
                            .SortType = If(w(1) = "group", CrystalDecisions.Shared.SortFieldType.GroupSortField, CrystalDecisions.Shared.SortFieldType.RecordSortField),
                            .SortDirection = If(w.Length > 3 AndAlso w(3) = "desc", CrystalDecisions.Shared.SortDirection.DescendingOrder, CrystalDecisions.Shared.SortDirection.AscendingOrder)})
                    Case "parameter"
                        ParameterFields.Add(New CrystalDecisions.Shared.ParameterField With {.Name = w(1)})
                    Case "section", "text", "subreport"
                        If section Is Nothing OrElse w(0) = "section" Then
                            section = New Section
                            ReportDefinition.Sections.Add(section)
                        End If
                        If w(0) = "text" Then
                            section.ReportObjects.Add(New TextObject With {.Name = w(1), .Text = text})
                        ElseIf w(0) = "subreport" Then
                            Dim subreport As New ReportDocument With {.Name = w(1)}
                            subreport.Read(lines)
                            section.ReportObjects.Add(New SubreportObject With {.Name = w(1), .SubreportName = w(1), .Subreport = subreport})
                        End If
                    Case Else
                        Throw New FormatException("Unknown report definition line: " & line)
                End Select
            Loop
        End Sub

        ''' <summary>
        ''' The report as text: title, formulas, record selection (selection, when given, in place of
        ''' RecordSelectionFormula), sort fields, parameters, each table's logon, margins, text
        ''' objects, then each subreport's part.
        ''' </summary>
        Friend Function Render(Optional ByVal selection As String = "") As String
            Dim sb As New StringBuilder
            sb.AppendLine("Report: " & SummaryInfo.ReportTitle)
            RenderTo(sb, "", If(String.IsNullOrEmpty(selection), RecordSelectionFormula, selection))
            Return sb.ToString()
        End Function

        Private Sub RenderTo(ByVal sb As StringBuilder, ByVal pad As String, ByVal selection As String)
            For Each f As FormulaFieldDefinition In DataDefinition.FormulaFields
                sb.AppendLine(pad & "Formula " & f.Name & " = " & f.Text.Trim())
            Next
            sb.AppendLine(pad & "Selection: " & selection)
            For Each sf As SortField In DataDefinition.SortFields
                sb.AppendLine(pad & If(sf.SortType = CrystalDecisions.Shared.SortFieldType.GroupSortField, "Group sort ", "Record sort ") & sf.Field.Reference &
                              If(sf.SortDirection = CrystalDecisions.Shared.SortDirection.AscendingOrder, " ascending", " descending"))
            Next
            For Each p As CrystalDecisions.Shared.ParameterField In ParameterFields
                sb.AppendLine(pad & "Parameter " & p.Name & " = " & String.Join(", ", p.CurrentValues.Select(Function(v) CStr(v.Value))))
            Next
            For Each t As Table In Database.Tables
                If t.Connection Is Nothing Then
                    sb.AppendLine(pad & "Table " & t.Name & ": no logon")
                Else
                    With t.Connection
                        sb.AppendLine(String.Format("{0}Table {1}: server {2}, database {3}, user {4}, type {5}", pad, t.Name, .ServerName, .DatabaseName, .UserID, .Type))
                    End With
                End If
            Next
            If pad = "" Then
                With PrintOptions.PageMargins
                    sb.AppendLine(String.Format("Margins: left {0}, top {1}, right {2}, bottom {3}", .leftMargin, .topMargin, .rightMargin, .bottomMargin))
                End With
            End If
            Dim objects As IEnumerable(Of ReportObject) = ReportDefinition.Sections.SelectMany(Function(s) s.ReportObjects)
            For Each o As TextObject In objects.OfType(Of TextObject)()
                sb.AppendLine(pad & "Text " & o.Name & " = " & o.Text)
            Next
            For Each o As SubreportObject In objects.OfType(Of SubreportObject)()
                sb.AppendLine(pad & "Subreport: " & o.SubreportName)
                o.Subreport.RenderTo(sb, pad & "  ", o.Subreport.RecordSelectionFormula)
            Next
        End Sub

        ''' <summary> The rendered text cut into pages of LinesPerPage lines. </summary>
        Friend Shared Function Paginate(ByVal text As String) As List(Of String)
            Dim lines() As String = text.TrimEnd().Split(New String() {Environment.NewLine}, StringSplitOptions.None)
            Dim pages As New List(Of String)
            For i As Integer = 0 To lines.Length - 1 Step LinesPerPage
                pages.Add(String.Join(Environment.NewLine, lines.Skip(i).Take(LinesPerPage)))
            Next
            Return pages
        End Function

        ''' <summary> Writes the rendered report to the DiskFileName of the options, as text. </summary>
        Public Sub Export(ByVal opts As CrystalDecisions.Shared.ExportOptions)
            File.WriteAllText(CType(opts.ExportDestinationOptions, CrystalDecisions.Shared.DiskFileDestinationOptions).DiskFileName, Render())
        End Sub

        Public Sub SetParameterValue(ByVal index As Integer, ByVal value As Object)
            ParameterFields(index).CurrentValues.Clear()
            ParameterFields(index).CurrentValues.Add(New CrystalDecisions.Shared.ParameterDiscreteValue With {.Value = value})
        End Sub

        ''' <summary> Prints on PrintOptions.PrinterName, else the default printer; page 0 to 0 is all. </summary>
        Public Sub PrintToPrinter(ByVal copies As Integer, ByVal collated As Boolean, ByVal startPage As Integer, ByVal endPage As Integer)
            Dim ps As New PrinterSettings With {.Copies = CShort(copies), .Collate = collated}
            If PrintOptions.PrinterName <> "" Then ps.PrinterName = PrintOptions.PrinterName
            Print(Render(), ps, startPage, endPage)
        End Sub

        ''' <summary> Prints the pages startPage to endPage of text (0: from the first, to the last). </summary>
        Friend Sub Print(ByVal text As String, ByVal ps As PrinterSettings, ByVal startPage As Integer, ByVal endPage As Integer)
            Dim pages As List(Of String) = Paginate(text)
            Dim page As Integer = Math.Max(startPage, 1) - 1
            Dim last As Integer = If(endPage > 0, Math.Min(endPage, pages.Count), pages.Count) - 1
            Using pd As New PrintDocument With {.PrinterSettings = ps, .DocumentName = SummaryInfo.ReportTitle},
                  font As New Font(FontFamily.GenericMonospace, 10)
                AddHandler pd.PrintPage, Sub(sender, e)
                                             e.Graphics.DrawString(pages(page), font, Brushes.Black, e.MarginBounds.Location)
                                             page += 1
                                             e.HasMorePages = page <= last
                                         End Sub
                pd.Print()
            End Using
        End Sub

        ''' <summary> Nothing is held but the definition in memory. </summary>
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

    ''' <summary> Shows the rendered report of ReportSource a page at a time in a text box. </summary>
    Public Class CrystalReportViewer
        Inherits System.Windows.Forms.UserControl

        Public Event Navigate As NavigateEventHandler

        Public ActiveViewIndex As Integer
        Public DisplayStatusBar As Boolean
        Public DisplayToolbar As Boolean
        ''' <summary> Shown as the record selection in place of the report's own, when not empty. </summary>
        Public SelectionFormula As String = ""
        Public ShowGroupTreeButton As Boolean
        Public ToolPanelView As ToolPanelViewType
        Public ViewTimeSelectionFormula As String = ""
        Public EnableDrillDown As Boolean
        Public ReportSource As Object

        Private ReadOnly Box As New TextBox With {.Multiline = True, .ReadOnly = True, .WordWrap = False, .HideSelection = False,
                                                  .ScrollBars = ScrollBars.Both, .Dock = DockStyle.Fill, .BackColor = Color.White}
        Private Pages As New List(Of String)
        Private Page As Integer
        Private ZoomValue As Integer = 100

        ''' <summary> The page lies on a grey backdrop. </summary>
        Public Sub New()
            BackColor = SystemColors.ControlDark
            Padding = New Padding(32)
            Controls.Add(Box)
        End Sub

        Private ReadOnly Property Report() As CrystalDecisions.CrystalReports.Engine.ReportDocument
            Get
                Return CType(ReportSource, CrystalDecisions.CrystalReports.Engine.ReportDocument)
            End Get
        End Property

        Public ReadOnly Property ParameterFieldInfo() As CrystalDecisions.Shared.ParameterFields
            Get
                Return Report.ParameterFields
            End Get
        End Property

        ''' <summary> percent: 1 fits the page width, 2 the whole page, else a percentage. </summary>
        Public Sub Zoom(ByVal percent As Integer)
            ZoomValue = percent
            ShowZoom()
        End Sub

        Private Sub ShowZoom()
            Dim size As Single = ZoomValue / 10.0F
            If (ZoomValue = 1 OrElse ZoomValue = 2) AndAlso Pages.Count > 0 Then
                Using f As New Font(FontFamily.GenericMonospace, 10)
                    Dim width As Integer = Pages.SelectMany(Function(p) p.Split(New String() {Environment.NewLine}, StringSplitOptions.None)).Max(Function(l) TextRenderer.MeasureText(l & " ", f).Width)
                    size = 10.0F * (Box.ClientSize.Width - SystemInformation.VerticalScrollBarWidth) / width
                    If ZoomValue = 2 Then size = Math.Min(size, 10.0F * Box.ClientSize.Height / (f.Height * (CrystalDecisions.CrystalReports.Engine.ReportDocument.LinesPerPage + 1)))
                End Using
            End If
            Box.Font = New Font(FontFamily.GenericMonospace, Math.Max(size, 1))
        End Sub

        ''' <summary> Renders the report again, shows page (kept within 1 to the last) and raises Navigate. </summary>
        Public Sub ShowNthPage(ByVal page As Integer)
            Pages = CrystalDecisions.CrystalReports.Engine.ReportDocument.Paginate(Report.Render(SelectionFormula))
            Me.Page = Math.Max(1, Math.Min(page, Pages.Count))
            Box.Text = Pages(Me.Page - 1)
            Box.Select(0, 0)
            ShowZoom()
            Box.ScrollToCaret()
            RaiseEvent Navigate(Me, New NavigateEventArgs With {.NewPageNumber = Me.Page})
        End Sub

        Public Sub ShowFirstPage()
            ShowNthPage(1)
        End Sub

        Public Sub ShowLastPage()
            ShowNthPage(Integer.MaxValue)
        End Sub

        Public Sub ShowNextPage()
            ShowNthPage(Page + 1)
        End Sub

        Public Sub ShowPreviousPage()
            ShowNthPage(Page - 1)
        End Sub

        ''' <summary> Shows the next place of text (case ignored) after the selection, selected. </summary>
        Public Function SearchForText(ByVal text As String) As Boolean
            For p As Integer = Math.Max(Page, 1) To Pages.Count
                Dim at As Integer = Pages(p - 1).IndexOf(text, If(p = Page, Box.SelectionStart + Box.SelectionLength, 0), StringComparison.CurrentCultureIgnoreCase)
                If at >= 0 Then
                    If p <> Page Then ShowNthPage(p)
                    Box.Select(at, text.Length)
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary> Asks for a file and exports the report shown to it. </summary>
        Public Sub ExportReport()
            Using dlg As New SaveFileDialog With {.FileName = Report.SummaryInfo.ReportTitle & ".pdf"}
                If dlg.ShowDialog(Me) = DialogResult.OK Then File.WriteAllText(dlg.FileName, Report.Render(SelectionFormula))
            End Using
        End Sub

        ''' <summary> Prints the report shown after a print dialog (printer, copies). </summary>
        Public Sub PrintReport()
            Using dlg As New PrintDialog
                If Report.PrintOptions.PrinterName <> "" Then dlg.PrinterSettings.PrinterName = Report.PrintOptions.PrinterName
                If dlg.ShowDialog(Me) = DialogResult.OK Then Report.Print(Report.Render(SelectionFormula), dlg.PrinterSettings, 0, 0)
            End Using
        End Sub
    End Class

End Namespace
