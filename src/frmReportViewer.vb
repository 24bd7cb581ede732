' Shows a Crystal Reports document in a viewer control with a toolbar for paging, zoom, text
' search, export, printing and e-mail. The caller fills the public fields before the form loads,
' because the viewer's Load handler reads them once to bind the report, its parameter values and a
' selection formula. Load jumps to the last page and back so that the Navigate handler can record
' the page count, and RefreshCurrentPageNumber then keeps the page box and arrow buttons in step.
' While the form exists, a process-wide UI thread exception handler filters one known viewer
' exception and logs the rest before rethrowing them.
Option Explicit On 

Friend Class frmReportViewer

    ''' <summary>
    ''' Used three ways: as the viewer's source, as the target of direct printing, and as the
    ''' document saved to PDF for mailing.
    ''' </summary>
    Public reportDocument As CrystalDecisions.CrystalReports.Engine.ReportDocument
    Public gReportDoc As GReportDoc
    ''' <summary>
    ''' Item(index) looks values up by key, not by position, so keys must run 0 to Count-1 without
    ''' gaps; a missing key throws KeyNotFoundException.
    ''' </summary>
    Public parameters As System.Collections.Generic.Dictionary(Of Int16, String)
    ''' <summary>
    ''' Nothing at load time disables the mail button; otherwise the mail dialog edits this same
    ''' object before sending.
    ''' </summary>
    Public MailParams As MSMailParam

    ''' <summary>
    ''' Each value is passed as a message code to FindMessage under this form's GUI domain, for
    ''' tooltips, menu text and dialog captions.
    ''' </summary>
    Private Enum EfrmReportViewer
        EcmdPrint = 1
        EcmdExport = 2
        EcmdSearch = 3
        EcmdZoom = 4
        EcmdFirstPage = 5
        EcmdPreviouspage = 6
        EcmdNextPage = 7
        EcmdLastpage = 8
        EZoomTitle = 9
        EZoomCaption = 10
        EPage = 11
        EZoomPageWidth = 12
        EZoomWholePage = 13
        EZoomCustom = 14
        EPreview = 15
        EMail = 16

    End Enum
    Private CurrentPage As Integer
    ''' <summary>
    ''' Stays 0 until Load derives it; while it is 0 the Navigate handler accepts any page number of
    ''' at least 1.
    ''' </summary>
    Private NbPages As Integer
    ''' <summary>
    ''' Remembers which print menu item was used last so the split button's main area repeats it; it
    ''' starts as direct printing.
    ''' </summary>
    Private _print As Boolean = True

    Private Sub LoadMessage()
        '================================
        ToolStripSplitButtonZoom.ToolTipText = GetMessage(EfrmReportViewer.EcmdZoom)
        ToolStripButtonPrint.ToolTipText = GetMessage(EfrmReportViewer.EcmdPrint)
        ToolStripButtonExport.ToolTipText = GetMessage(EfrmReportViewer.EcmdExport)
        ToolStripButtonSearchText.ToolTipText = GetMessage(EfrmReportViewer.EcmdSearch)
        ToolStripButtonFirstPage.ToolTipText = GetMessage(EfrmReportViewer.EcmdFirstPage)
        ToolStripButtonPreviousPage.ToolTipText = GetMessage(EfrmReportViewer.EcmdPreviouspage)
        ToolStripButtonNextPage.ToolTipText = GetMessage(EfrmReportViewer.EcmdNextPage)
        ToolStripButtonLastPage.ToolTipText = GetMessage(EfrmReportViewer.EcmdLastpage)
        ToolStripMenuItemPrint.Text = GetMessage(EfrmReportViewer.EcmdPrint)
        ToolStripMenuItemPrintSettings.Text = GetMessage(EfrmReportViewer.EPreview)
        ToolStripButtonMail.ToolTipText = GetMessage(EfrmReportViewer.EMail)
        ToolStripLabelCurrentPageNumber.Text = GetMessage(EfrmReportViewer.EPage)
        PageWidthToolStripMenuItem.Text = GetMessage(EfrmReportViewer.EZoomPageWidth)
        WholePageToolStripMenuItem.Text = GetMessage(EfrmReportViewer.EZoomWholePage)
        CustomizeToolStripMenuItem.Text = GetMessage(EfrmReportViewer.EZoomCustom) + "..."
    End Sub

    Private Function GetMessage(ByVal code As EfrmReportViewer) As String
        '==================================================================

        Return GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDfrmReportViewer, code)
    End Function


    ''' <summary>
    ''' The viewer is hidden while its source, parameters, zoom and formula are set, and is shown
    ''' again only after the page count is known.
    ''' </summary>
    Private Sub CrystalViewer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles CrystalViewer.Load

        If MailParams Is Nothing Then
            ToolStripButtonMail.Enabled = False
        End If

        LoadMessage()

        CrystalViewer.Visible = False

        CrystalViewer.ReportSource = reportDocument

        If Not parameters Is Nothing Then

            Dim index As Short

            For index = 0 To parameters.Count - 1

                ' Dictionary entries beyond the report's parameter field count are skipped, so
                ' extra values are ignored silently.
                If CrystalViewer.ParameterFieldInfo.Count > index Then
                    Dim paramField As CrystalDecisions.Shared.ParameterField = CrystalViewer.ParameterFieldInfo.Item(index)
                    Dim discrete As New CrystalDecisions.Shared.ParameterDiscreteValue
                    discrete.Value = parameters.Item(index)
                    paramField.CurrentValues.Add(discrete)
                End If
            Next

        End If


        ' 1 selects page-width zoom, matching the Page Width menu item.
        CrystalViewer.Zoom(1)


        If Not gReportDoc Is Nothing Then
            CrystalViewer.SelectionFormula = gReportDoc.MainRecordSelectionFormula
        End If

        'force reporting
        CrystalViewer.ShowLastPage()
        ' Takes whatever last page number Navigate recorded in CurrentPage during ShowLastPage;
        ' for a 12-page report NbPages becomes 12, and ShowFirstPage then moves CurrentPage back
        ' to 1.
        NbPages = CurrentPage
        CrystalViewer.ShowFirstPage()

        CrystalViewer.Show()
        CrystalViewer.Visible = True


        CrystalViewer.EnableDrillDown = False


    End Sub

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' The viewer reads 1 as page width and 2 as whole page, and larger values as percentages,
    ''' which the menu items below use from 25 to 400.
    ''' </summary>
    Private Sub Zoom_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PageWidthToolStripMenuItem.Click
        CrystalViewer.Zoom(1)
    End Sub
    Private Sub WholePageToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles WholePageToolStripMenuItem.Click
        CrystalViewer.Zoom(2)
    End Sub
    Private Sub ToolStripMenuItem2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripMenuItem2.Click
        CrystalViewer.Zoom(400)
    End Sub
    Private Sub ToolStripMenuItem3_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripMenuItem3.Click
        CrystalViewer.Zoom(300)
    End Sub
    Private Sub ToolStripMenuItem4_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripMenuItem4.Click
        CrystalViewer.Zoom(200)
    End Sub
    Private Sub ToolStripMenuItem5_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripMenuItem5.Click
        CrystalViewer.Zoom(150)
    End Sub
    Private Sub ToolStripMenuItem6_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripMenuItem6.Click
        CrystalViewer.Zoom(100)
    End Sub
    Private Sub ToolStripMenuItem7_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripMenuItem7.Click
        CrystalViewer.Zoom(75)
    End Sub
    Private Sub ToolStripMenuItem8_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripMenuItem8.Click
        CrystalViewer.Zoom(50)
    End Sub
    Private Sub ToolStripMenuItem9_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripMenuItem9.Click
        CrystalViewer.Zoom(25)
    End Sub
    Private Sub CustomizeToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CustomizeToolStripMenuItem.Click
        Dim value As Integer
        ' Zoom changes only when the dialog returns OK; the value entered is limited to the range
        ' 0 to 400.
        If GGlobal.GUII.AskInteger(0, 400, value, GetMessage(EfrmReportViewer.EZoomCaption), GetMessage(EfrmReportViewer.EcmdZoom), Nothing) = Windows.Forms.DialogResult.OK Then
            CrystalViewer.Zoom(value)
        End If
    End Sub

    Private Sub ToolStripButtonSearchText_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonSearchText.Click
        'read value
        Dim Inputbox As New GInputBox
        Dim Value As String = ""
        Dim Msg As String = GetMessage(EfrmReportViewer.EcmdSearch)
        ' The search runs only when the input box is confirmed, using the text as entered.
        If Inputbox.InputValue(Msg, "", Value, "") Then
            'search in view
            CrystalViewer.SearchForText(Value)
        End If
    End Sub

    Private Sub ToolStripButtonFirstPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonFirstPage.Click
        CrystalViewer.ShowFirstPage()
    End Sub

    Private Sub ToolStripButtonLastPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonLastPage.Click
        CrystalViewer.ShowLastPage()
    End Sub

    Private Sub ToolStripButtonNextPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonNextPage.Click
        CrystalViewer.ShowNextPage()
    End Sub

    Private Sub ToolStripButtonPreviousPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonPreviousPage.Click
        CrystalViewer.ShowPreviousPage()
    End Sub

    Private Sub CrystalViewer_Navigate(ByVal source As Object, ByVal e As CrystalDecisions.Windows.Forms.NavigateEventArgs) Handles CrystalViewer.Navigate
        ' Pages below 1 are ignored, and so are pages above the known count once NbPages is set;
        ' for example, with NbPages 5 a move to page 7 leaves CurrentPage unchanged.
        If ((e.NewPageNumber >= 1) And ((e.NewPageNumber <= NbPages) Or (NbPages = 0))) Then
            CurrentPage = e.NewPageNumber
            RefreshCurrentPageNumber()
        End If
    End Sub

    ''' <summary>
    ''' Arrow buttons follow the position: on page 1 of 1 all four are disabled, and on page 3 of 5
    ''' all four are enabled.
    ''' </summary>
    Private Sub RefreshCurrentPageNumber()
        ToolStripTxtNumPage.Text = CurrentPage.ToString
        ToolStripLblTotPage.Text = String.Format(" / {0}", NbPages)
        ToolStripButtonPreviousPage.Enabled = CurrentPage > 1
        ToolStripButtonFirstPage.Enabled = CurrentPage > 1
        ToolStripButtonLastPage.Enabled = CurrentPage < NbPages
        ToolStripButtonNextPage.Enabled = CurrentPage < NbPages
    End Sub


    Private Sub ToolStripButtonExport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButtonExport.Click
        CrystalViewer.ExportReport()
    End Sub


    ''' <summary>
    ''' Clicking the button area, not its drop-down, replays the last chosen mode through
    ''' PerformClick, so the menu item handlers stay the only print path.
    ''' </summary>
    Private Sub ToolStripButtonPrint_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonPrint.ButtonClick
        If _print Then
            ToolStripMenuItemPrint.PerformClick()
        Else
            ToolStripMenuItemPrintSettings.PerformClick()
        End If
    End Sub

    Private Sub ToolStripMenuItemPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemPrint.Click
        ' The split button takes on the chosen item's image and tooltip so its face shows which
        ' mode it will repeat.
        ToolStripButtonPrint.Image = ToolStripMenuItemPrint.Image
        ToolStripButtonPrint.ToolTipText = ToolStripMenuItemPrint.ToolTipText
        _print = True
        If reportDocument IsNot Nothing Then
            Try

                ' One copy, not collated, with start and end page 0, which Crystal treats as all
                ' pages.
                Me.reportDocument.PrintToPrinter(1, False, 0, 0)

            Catch ex As Exception
                ' Print errors end here: the user sees the translated failure text plus the
                ' exception message, and the exception is not rethrown.
                MsgBox(GGlobal.GUII.Translator.GetGlobalMessage(GDeclaration.EGGUIDglobalMessages.EGUPrintingFailed) + vbCrLf + vbCrLf + ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.SystemModal + MsgBoxStyle.ApplicationModal)
            End Try
        End If
    End Sub
    Private Sub ToolStripMenuItemPrintSettings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemPrintSettings.Click
        ToolStripButtonPrint.Image = ToolStripMenuItemPrintSettings.Image
        ToolStripButtonPrint.ToolTipText = ToolStripMenuItemPrintSettings.ToolTipText

        _print = False
        Try

            ' Goes through the viewer's own print dialog, unlike the menu item above, which sends
            ' the report straight to the default printer.
            CrystalViewer.PrintReport()

        Catch ex As Exception
            MsgBox(GGlobal.GUII.Translator.GetGlobalMessage(GDeclaration.EGGUIDglobalMessages.EGUPrintingFailed) + vbCrLf + vbCrLf + ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.SystemModal + MsgBoxStyle.ApplicationModal)
        End Try

    End Sub

    Private Sub ToolStripButtonMail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonMail.Click
        Dim MailForm As New frmMailMessage
        ' The dialog gets the same MailParams object, so its edits, including the attachment name,
        ' are what the steps below use.
        MailForm.MailParam = MailParams

        MailForm.mode = frmMailMessage.EmsgMode.ESingle
        If MailForm.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' The report is written to a PDF at the attachment path, sent, then deleted; the
            ' delete runs only after SendToEMail returns without throwing.
            GGUI.SaveReportToPdf(reportDocument, MailParams.MSMail_AttachmentName)
            GGUI.SendToEMail(MailParams)
            System.IO.File.Delete(MailParams.MSMail_AttachmentName)
        End If
    End Sub

    ''' <summary>
    ''' Non-numeric or out-of-range text is left in the box as typed and the page does not change;
    ''' for example, "7" with 5 pages is ignored.
    ''' </summary>
    Private Sub ToolStripTxtNumPage_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripTxtNumPage.Validated
        Dim newPage As Integer = 0
        If Integer.TryParse(ToolStripTxtNumPage.Text, newPage) Then
            If newPage > 0 AndAlso newPage <= NbPages Then
                CrystalViewer.ShowNthPage(newPage)
                CurrentPage = newPage
                RefreshCurrentPageNumber()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Attached to Application.ThreadException in New, so it sees unhandled UI thread exceptions
    ''' from the whole application, not only this form.
    ''' </summary>
    Private Sub CrystalReport_UIThreadException(ByVal sender As Object, ByVal t As System.Threading.ThreadExceptionEventArgs)
        ' Only a NullReferenceException whose Source is the viewer's assembly is swallowed; every
        ' other exception goes on to be logged and rethrown.
        If Not t Is Nothing AndAlso TypeOf t.Exception Is NullReferenceException AndAlso t.Exception.Source = "CrystalDecisions.Windows.Forms" Then
            'This is a know bug in Crystal 11 that is probably related to the ReportViewer and the ToolTip Window.
            'Used to suppress NullReferenceException messages.
            Return
        End If
        If Not t Is Nothing AndAlso Not t.Exception Is Nothing Then
            ' Any failure while building or writing the trace is swallowed so that the original
            ' exception is still rethrown below.
            Try
                Dim msg As String = t.Exception.ToString
                Dim trace As New GBasicCS.GTrace(GBasicCS.TraceSourceEnum.EGPL)
                Dim p As Process = Process.GetCurrentProcess
                If Not p Is Nothing Then
                    msg = String.Concat(p.ProcessName, ": ", msg)
                End If
                trace.Print(GBasicCS.TraceLevel.ETraceError, msg)
            Catch ex As Exception
            End Try

            Throw t.Exception
        End If
    End Sub

    ''' <summary>
    ''' Application.ThreadException is shared, so the handler is removed when the form is disposed;
    ''' otherwise a closed form would keep receiving exceptions and stay referenced.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        AddHandler Application.ThreadException, AddressOf CrystalReport_UIThreadException
        ' The handler goes with the form.
        AddHandler Me.Disposed, Sub() RemoveHandler Application.ThreadException, AddressOf CrystalReport_UIThreadException

    End Sub


End Class
