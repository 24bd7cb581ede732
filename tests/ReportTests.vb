Imports System.IO
Imports GUI
Imports CrystalDecisions.CrystalReports.Engine

''' <summary> GReportDoc, GReportViewer and frmReportViewer on the report definition Sales.rpt. </summary>
Public Class ReportTests
    ''' <summary>
    ''' Resolved three folders above the test binary's folder; every test loads this report
    ''' definition, either through ReportFileName or through ReportDocument.Load.
    ''' </summary>
    Private Shared ReadOnly Data As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "Sales.rpt"))

    ''' <summary> Loads Sales.rpt into rd, applies setup, runs Action to a file and returns its text. </summary>
    Private Shared Function Render(ByVal rd As GReportDoc, ByVal setup As Action(Of GReportDoc)) As String
        ' Each call gets its own temp path, so renders never read each other's output, and the
        ' file is deleted once its text is read.
        Dim out As String = Path.GetTempFileName()
        rd.ReportFileName = Data
        setup(rd)
        ' Destination and PDFName are set after setup runs, so a setup action cannot redirect the
        ' output away from this file.
        rd.Destination = GReportViewer.DestinationEnum.ToFile
        rd.PDFName = out
        ' Setting Action to 1 runs the report. Each run clears every setting (see
        ' Action_resets...), so a GReportDoc reused across Render calls starts from defaults.
        rd.Action = 1
        Render = File.ReadAllText(out)
        File.Delete(out)
    End Function

    ''' <summary> The PDFs printed to ~/PDF in the last minutes whose text holds text. </summary>
    Private Shared Function Printed(ByVal text As String) As Integer
        ' With no PDF folder yet, nothing has printed. This returns zero rather than throwing, so
        ' WaitFor keeps polling.
        If Not Directory.Exists(PdfDir) Then Return 0
        ' Matching files are counted rather than just detected, so the printer tests can demand
        ' exactly two jobs.
        Return Directory.GetFiles(PdfDir, "*.pdf").Count(
            Function(pdf)
                ' Only files written in the last five minutes count. The ticks in callers' titles
                ' keep older jobs from matching.
                If File.GetLastWriteTime(pdf) < Date.Now.AddMinutes(-5) Then Return False
                ' PdfText starts a pdftotext process per file, which is why the cheaper write-time
                ' check comes first.
                Return PdfText(pdf).Contains(text)
            End Function)
    End Function

    ''' <summary>
    ''' Host and port come from SMTP_HOST and SMTP_PORT. The attachment's file name must show up in
    ''' the sent mail, and the tests assert that the file is gone after Action.
    ''' </summary>
    Private Shared Sub SetMail(ByVal rd As GReportDoc, ByVal attachment As String, ByVal subject As String)
        rd.SetMailParam(Environment.GetEnvironmentVariable("SMTP_HOST"), CInt(Environment.GetEnvironmentVariable("SMTP_PORT")), "shop@example.com", attachment, "", "", False)
        rd.MSMail_ToList = "boss@example.com"
        rd.MSMail_Subject = subject
    End Sub

    Private Shared Function MailboxHas(ByVal text As String) As Boolean
        ' Polls for up to 30 s, rereading every message file in the maildir on each pass until one
        ' holds the text.
        Return WaitFor(Function() Mails().Any(Function(f) File.ReadAllText(f).Contains(text)))
    End Function

    ''' <summary> The toolbar item of the viewer form f, also one in a drop-down. </summary>
    Private Shared Function Item(ByVal f As Form, ByVal name As String) As ToolStripItem
        ' Ctl searches the form recursively, so the strip is found wherever it sits.
        Dim items As ToolStripItemCollection = DirectCast(Ctl(f, "ToolStrip1"), ToolStrip).Items
        ' When the top-level lookup gives Nothing, each drop-down is searched. First throws if
        ' none has the item, and the viewer test's Catch records that in err.
        Return If(items(name), items.OfType(Of ToolStripDropDownItem)().Select(Function(d) d.DropDownItems(name)).First(Function(i) i IsNot Nothing))
    End Function

    ''' <summary>
    ''' Settings made after SubreportToChange go to that subreport, and its output lines carry a
    ''' two-space indent. Here the second Connect and Formulas(0) reach Orders, while Article keeps
    ''' the GUITest logon.
    ''' </summary>
    <Fact>
    Public Sub Action_ToFile_writes_the_report_with_every_setting()
        Dim text As String = Render(New GReportDoc,
            Sub(r)
                r.ReportTitle = "Sales 2024"
                r.Connect = "DSN=GUITest;UID=rep;PWD=secret"
                r.Formulas(0) = "Title = 'March'"
                ' The {d '...'} marker is rewritten as a #MM/dd/yyyy# literal in the output.
                r.SelectionFormula = "{Orders.Date} >= {d '2024-03-01'}"
                ' A leading minus gives a descending record sort. SortFields_fill... shows that a
                ' trailing minus does the same.
                r.SortFields(0) = "-{Article.Price}"
                r.ParameterFields(0) = "Customer;Smith;True"
                r.GraphText(0) = "Sales graph"
                ' Only the bottom margin changes: left, top and right stay at 300, 400 and 300.
                r.MarginBottom = 500
                r.SubreportToChange = "Orders"
                r.Connect = "DSN=Stock;UID=clerk;PWD=pw"
                r.Formulas(0) = "Note = 'late'"
            End Sub)
        For Each line As String In {"Report: Sales 2024", "Formula Title = 'March'", "Selection: {Orders.Date} >= #03/01/2024#",
                                    "Record sort {Article.Price} descending", "Parameter Customer = Smith",
                                    "Table Article: server GUITest, database GUITest, user rep, type SQL",
                                    "Margins: left 300, top 400, right 300, bottom 500", "Text Heading = Sales graph",
                                    "  Formula Note = 'late'", "  Table Orders: server Stock, database Stock, user clerk, type SQL"}
            ' Appending NewLine makes each expected line match up to its end, so extra text after
            ' it fails the test.
            Assert.Contains(line & Environment.NewLine, text)
        Next
        ' The user name from Connect is printed, but the password must appear nowhere in the
        ' output.
        Assert.DoesNotContain("secret", text)
    End Sub

    <Fact>
    Public Sub Action_ToPrinter_prints_each_copy_on_the_printer()
        ' Ticks make the title unique, so Printed counts only jobs from this run.
        Dim title As String = "Copies " & Date.Now.Ticks
        Dim rd As New GReportDoc
        rd.ReportFileName = Data
        rd.ReportTitle = title
        rd.CopiesToPrinter = 2
        ' PdfDir is where this printer writes its jobs, and Printed scans that folder.
        rd.PrinterName = "PDF"
        rd.Destination = GReportViewer.DestinationEnum.ToPrinter
        rd.Action = 1
        ' Exactly two PDFs with the title must appear, one per copy, within WaitFor's 30 s.
        Assert.True(WaitFor(Function() Printed("Report: " & title) = 2))
    End Sub

    <Fact>
    Public Sub Action_ToMail_sends_the_report_and_deletes_the_attachment()
        ' The fixed name is what the mail must carry as filename=sales-mail.pdf.
        Dim attachment As String = Path.Combine(Path.GetTempPath(), "sales-mail.pdf")
        Dim rd As New GReportDoc
        rd.ReportFileName = Data
        SetMail(rd, attachment, "Report by mail")
        rd.Destination = GReportViewer.DestinationEnum.ToMail
        rd.Action = 1
        Assert.True(MailboxHas("Report by mail"))
        Assert.True(MailboxHas("filename=sales-mail.pdf"))
        Assert.False(File.Exists(attachment))
    End Sub

    <Fact>
    Public Sub Action_ToWindow_shows_the_report_and_every_button_works()
        ' Initialises the library once, caching it in UI, before the viewer form is driven.
        GU()
        Dim attachment As String = Path.Combine(Path.GetTempPath(), "viewer-mail.pdf"), exported As String = Path.Combine(Path.GetTempPath(), "viewer-export.pdf")
        Dim title As String = "Window " & Date.Now.Ticks, seen As New List(Of String), err As Exception = Nothing
        ' The export target is removed first, so the read at the end sees only this run's export.
        File.Delete(exported)
        Dim rd As New GReportDoc
        rd.ReportFileName = Data
        rd.ReportTitle = title
        rd.ParameterFields(0) = "Customer;Smith;"
        rd.SelectionFormula = "{Article.Code} = 'A1'"
        SetMail(rd, attachment, "Report from the viewer")
        rd.Destination = GReportViewer.DestinationEnum.ToWindow
        ' The handler is armed before Action. The assertions on err and seen below rely on Action
        ' returning only after this handler has closed the viewer.
        OnShown("frmReportViewer",
            Sub(f)
                ' Failures are stored in err rather than thrown, so cmdClose still runs, Action
                ' returns, and Assert.Null reports the error.
                Try
                    ' The viewer's first child is the text box whose font size and selection the
                    ' steps below read.
                    Dim box As TextBox = DirectCast(Ctl(f, "CrystalViewer").Controls(0), TextBox)
                    ' Joins the page box and the total label, giving entries such as "1 / 2".
                    Dim page As Func(Of String) = Function() Item(f, "ToolStripTxtNumPage").Text & Item(f, "ToolStripLblTotPage").Text
                    seen.Add(page())
                    ' With two pages, Next, Previous, Last and First give 2, 1, 2, 1 after the
                    ' initial 1.
                    For Each name As String In {"ToolStripButtonNextPage", "ToolStripButtonPreviousPage", "ToolStripButtonLastPage", "ToolStripButtonFirstPage"}
                        Item(f, name).PerformClick()
                        seen.Add(page())
                    Next
                    Item(f, "ToolStripTxtNumPage").Text = "2"
                    ' Typing 2 and then moving focus from the page box to the text box commits the
                    ' number, giving "2 / 2".
                    DirectCast(Item(f, "ToolStripTxtNumPage"), ToolStripTextBox).Focus()
                    box.Focus()
                    seen.Add(page())
                    ' After this item the box font reads 20 in the expected list.
                    Item(f, "ToolStripMenuItem4").PerformClick()
                    seen.Add(box.Font.Size.ToString)
                    ' Each dialog handler is armed before the click that opens it, because
                    ' PerformClick does not return while the modal dialog is open.
                    OnShown("frmInteger", Sub(d)
                                              Ctl(d, "txtValue").Text = "150"
                                              Click(d, "cmdOK")
                                          End Sub)
                    Item(f, "CustomizeToolStripMenuItem").PerformClick()
                    seen.Add(box.Font.Size.ToString)
                    ' The search starts from page 1. The lower-case query selects "Table Orders"
                    ' on page 2, so matching ignores case.
                    Item(f, "ToolStripButtonFirstPage").PerformClick()
                    OnShown("frmInputComment", Sub(d)
                                                   Ctl(d, "txtValue").Text = "table orders"
                                                   Click(d, "cmdOK")
                                               End Sub)
                    Item(f, "ToolStripButtonSearchText").PerformClick()
                    seen.Add(page() & " " & box.SelectedText)
                    Item(f, "ToolStripMenuItemPrint").PerformClick()
                    ' Answers the dialog titled Print that the next click opens.
                    OnShown("Print", Sub(d) d.Controls.OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick())
                    Item(f, "ToolStripMenuItemPrintSettings").PerformClick()
                    OnShown("Save As", Sub(d)
                                           LetThumbnailsFinish()
                                           ' The file-name box is found by its preset title.pdf
                                           ' text and replaced with the export path.
                                           d.Controls.OfType(Of ComboBox)().First(Function(c) c.Text = title & ".pdf").Text = exported
                                           d.Controls.OfType(Of Button)().First(Function(b) b.Text = "Save").PerformClick()
                                       End Sub)
                    Item(f, "ToolStripButtonExport").PerformClick()
                    OnShown("frmMailMessage", Sub(d) Click(d, "cmdOK"))
                    Item(f, "ToolStripButtonMail").PerformClick()
                Catch ex As Exception
                    err = ex
                End Try
                ' Runs whether or not a step failed, so the modal viewer always closes.
                Click(f, "cmdClose")
            End Sub)
        rd.Action = 1
        Assert.Null(err)
        ' Order: the initial page, four navigation buttons, the typed page, two font sizes, then
        ' the search result.
        Assert.Equal({"1 / 2", "2 / 2", "1 / 2", "2 / 2", "1 / 2", "2 / 2", "20", "15", "2 / 2 Table Orders"}, seen)
        ' The closed viewer leaves the program's UI exceptions to the program's own handler.
        Dim handled As Boolean, handler As Threading.ThreadExceptionEventHandler = Sub(s, e) handled = True
        ' Once the viewer is closed, a raised UI exception must reach a handler added now.
        AddHandler Application.ThreadException, handler
        Application.OnThreadException(New Exception("after the viewer"))
        RemoveHandler Application.ThreadException, handler
        Assert.True(handled)
        Dim text As String = File.ReadAllText(exported)
        File.Delete(exported)
        Assert.Contains("Report: " & title, text)
        Assert.Contains("Parameter Customer = Smith", text)
        ' Single quotes in the selection come out as double quotes.
        Assert.Contains("Selection: {Article.Code} = ""A1""", text)
        Assert.True(MailboxHas("Report from the viewer"))
        Assert.False(File.Exists(attachment))
        ' Printing from the viewer must also leave two PDFs with this title.
        Assert.True(WaitFor(Function() Printed("Report: " & title) = 2))
    End Sub

    <Fact>
    Public Sub GReportViewer_on_a_ReportDocument_and_SaveReportToPdf()
        Dim doc As New ReportDocument
        doc.Load(Data)
        Dim out As String = Path.GetTempFileName()
        ' Parameters are keyed by Short index; index 1 is reported as Region.
        Dim grv As New GReportViewer(doc) With {.FileName = out, .Parameters = New Dictionary(Of Short, String) From {{0, "Smith"}, {1, "North"}}}
        grv.Print(GReportViewer.DestinationEnum.ToFile)
        Assert.Contains("Parameter Region = North", File.ReadAllText(out))
        File.Delete(out)
        ' The fallback's drive is a folder "C:" here; Mono maps its '\' when writing, not in File.Exists.
        Dim name As String = ""
        ' Created relative to the current directory and removed with all its contents at the end.
        Directory.CreateDirectory("C:")
        ' name goes in empty, and the call fills it with the path it chose.
        GGUI.SaveReportToPdf(doc, name)
        Assert.Equal("C:\file1.pdf", name)
        Assert.True(File.Exists(Path.Combine("C:", "file1.pdf")))
        Directory.Delete("C:", True)
    End Sub

    <Fact>
    Public Sub GetReportIcon_gives_a_48x48_png()
        ' GetReportIcon returns image bytes. The test checks their format, size and bottom-right
        ' pixel colour.
        Using bmp As New Bitmap(New MemoryStream(GReportViewer.GetReportIcon(SystemIcons.Information)))
            Assert.Equal(Imaging.ImageFormat.Png, bmp.RawFormat)
            Assert.Equal(New Size(48, 48), bmp.Size)
            Assert.Equal(Color.FromArgb(188, 192, 195).ToArgb, bmp.GetPixel(47, 47).ToArgb)
        End Using
    End Sub

    <Fact>
    Public Sub Connect_and_the_MDB_switch_of_Password_UserName_DataFiles()
        ' The previous ODBCINI is kept and restored in Finally, so later tests see the original
        ' setting.
        Dim ini As String = Path.GetTempFileName(), odbcini As String = Environment.GetEnvironmentVariable("ODBCINI")
        ' Lines end in vbLf. Database=SalesDb is what the output reports as the database.
        File.WriteAllText(ini, "[Sales]" & vbLf & "Driver=ODBC Driver 18 for SQL Server" & vbLf & "Database=SalesDb" & vbLf)
        Environment.SetEnvironmentVariable("ODBCINI", ini)
        Try
            Dim rd As New GReportDoc
            ' A SQL Server DSN gives its database; the second and third values are user and password.
            Dim text As String = Render(rd, Sub(r) r.Connect = "DSN=Sales;UID=rep;PWD=pw")
            Assert.Contains("Table Article: server Sales, database SalesDb, user rep, type SQL", text)
            Assert.Contains("  Table Orders: server Sales, database SalesDb, user rep, type SQL", text)
            ' Tables with no connection set, in the main report or a subreport, keep their own logon.
            Assert.Contains("  Table Orders: no logon", Render(rd, Sub(r) r.ReportTitle = "None"))
            text = Render(rd, Sub(r)
                                  r.SubreportToChange = "Orders"
                                  r.Connect = "DSN=Sales;UID=rep;PWD=pw"
                              End Sub)
            ' A connection set only for the subreport leaves the main table with no logon.
            Assert.Contains("Table Article: no logon", text)
            Assert.Contains("  Table Orders: server Sales, database SalesDb, user rep, type SQL", text)
            ' Any one of Password, UserName or DataFiles switches the Stock table to MDB. UserName
            ' replaces the user, and DataFiles(0) replaces both server and database with the path.
            Dim cases As New Dictionary(Of String, Action(Of GReportDoc)) From {
                {"server Sales, database SalesDb, user rep, type MDB", Sub(r) r.Password = "x"},
                {"server Sales, database SalesDb, user boss, type MDB", Sub(r) r.UserName = "boss"},
                {"server /data/sales.mdb, database /data/sales.mdb, user rep, type MDB", Sub(r) r.DataFiles(0) = "/data/sales.mdb"}}
            For Each c As KeyValuePair(Of String, Action(Of GReportDoc)) In cases
                ' Every case reuses rd, relying on each Action clearing the previous case's
                ' settings.
                Assert.Contains("Table Stock: " & c.Key, Render(rd, Sub(r)
                                                                        r.Connect = "DSN=Sales;UID=rep;PWD=pw"
                                                                        c.Value.Invoke(r)
                                                                    End Sub))
            Next
        Finally
            Environment.SetEnvironmentVariable("ODBCINI", odbcini)
            File.Delete(ini)
        End Try
    End Sub

    <Fact>
    Public Sub Formulas_by_index_by_name_and_per_subreport()
        Dim text As String = Render(New GReportDoc,
            Sub(r)
                ' Formulas(1) with a bare value fills the formula reported as Period, while the
                ' default indexer with a "Name = " prefix yields Total.
                r.Formulas(1) = "'Q1'"
                r(2) = "Total = Sum({Stock.Qty})"
                ' The upper-case name still reaches the Orders subreport, as the indented Note
                ' line shows.
                r.SubreportToChange = "ORDERS"
                r.Formulas(0) = "Note = 'sub'"
            End Sub)
        Assert.Contains("Formula Period = 'Q1'", text)
        Assert.Contains("Formula Total = Sum({Stock.Qty})", text)
        Assert.Contains("  Formula Note = 'sub'", text)
    End Sub

    <Fact>
    Public Sub SelectionFormula_converts_dates_and_quotes_per_report()
        Dim text As String = Render(New GReportDoc,
            Sub(r)
                ' A ts marker gains a 00:00:00 time, a d marker gives a date only, and quoted
                ' strings switch to double quotes.
                r.SelectionFormula = "{Orders.Date} >= {ts '2024-03-01'} and {Orders.Date} < {d '2024-04-01'} and {Article.Label} <> 'x'"
                r.SubreportToChange = "Orders"
                r.SelectionFormula = "{Orders.Qty} > 0"
            End Sub)
        ' The trailing NewLine proves the subreport's selection is not appended to the main one.
        Assert.Contains("Selection: {Orders.Date} >= #03/01/2024 00:00:00# and {Orders.Date} < #04/01/2024# and {Article.Label} <> ""x""" & Environment.NewLine, text)
        Assert.Contains("  Selection: {Orders.Qty} > 0", text)
    End Sub

    <Fact>
    Public Sub SelectionFormula_converts_a_leading_marker_and_leaves_one_whose_date_does_not_parse()
        Dim text As String = Render(New GReportDoc,
            Sub(r) r.SelectionFormula = "{ts '2024-03-01'} <= {Move.When} and {Move.When} <> {d '2024-02-30'} and {Move.When} < {d '2024-04-01'}")
        Assert.Contains("Selection: #03/01/2024 00:00:00# <= {Move.When} and {Move.When} <> {d ""2024-02-30""} and {Move.When} < #04/01/2024#" & Environment.NewLine, text)
    End Sub

    <Fact>
    Public Sub SortFields_fill_record_slots_after_group_sorts_with_fields_and_formulas()
        Dim text As String = Render(New GReportDoc,
            Sub(r)
                r.SortFields(0) = "{Article.Price}"
                ' The record sorts follow the report's existing group sort on Article.Label, and
                ' the trailing minus makes {@Total} descending.
                r.SortFields(1) = "{@Total}-"
            End Sub)
        Assert.Contains("Group sort {Article.Label} ascending" & Environment.NewLine &
                        "Record sort {Article.Price} ascending" & Environment.NewLine &
                        "Record sort {@Total} descending", text)
    End Sub

    <Fact>
    Public Sub Action_resets_every_setting_and_margins_change_only_with_MarginBottom()
        Dim rd As New GReportDoc
        Render(rd, Sub(r)
                       r.ReportTitle = "First"
                       r.Connect = "DSN=GUITest;UID=rep;PWD=pw"
                       r.Formulas(0) = "Title = 'First'"
                       r.SelectionFormula = "{Article.Code} = 'A1'"
                       r.SortFields(0) = "{Article.Price}"
                       r.ParameterFields(0) = "Customer;Smith;"
                       r.GraphText(0) = "First graph"
                       r.MarginBottom = 500
                   End Sub)
        ' An empty setup on the reused rd must render exactly as a fresh GReportDoc does.
        Dim text As String = Render(rd, Sub(r)
                                        End Sub)
        Assert.Equal(Render(New GReportDoc, Sub(r)
                                            End Sub), text)
        ' The bottom margin set to 500 in the first render is back to 400.
        Assert.Contains("Margins: left 300, top 400, right 300, bottom 400", text)
    End Sub
End Class
