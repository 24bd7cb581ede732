Imports System.IO
Imports System.Text.RegularExpressions
Imports GUI

''' <summary>
''' Jobs that talk to programs outside the library: the local SMTP server and its maildir
''' (SMTP_HOST, SMTP_PORT, SMTP_MAILDIR from scripts/setup.sh), the PDF printer (jobs land in
''' ~/PDF), this user's desktop folders, and X programs found through xdotool.
''' </summary>
Public Class MailPrintShellTests
    ''' <summary>
    ''' A GUID in the folder name keeps test runs from sharing files. The shared constructor creates
    ''' the folder before the tests use it.
    ''' </summary>
    Private Shared ReadOnly Tmp As String = Path.Combine(Path.GetTempPath(), "guitest-" & Guid.NewGuid().ToString("N"))
    Private Shared MsgBoxText As String

    Shared Sub New()
        Directory.CreateDirectory(Tmp)
    End Sub

    ''' <summary> Answers the next message box, keeping its text. </summary>
    Private Shared Sub AnswerNextMsgBox(ByVal answer As DialogResult)
        ' Cleared first, so text kept from an earlier box cannot satisfy a later assertion.
        MsgBoxText = Nothing
        OnShown("MessageBoxForm", Sub(f)
                                      MsgBoxText = MsgText(f)
                                      ' Setting DialogResult on a modal form closes it with that
                                      ' answer, so the box never waits for a user.
                                      f.DialogResult = answer
                                  End Sub)
    End Sub

    Private Shared Function FSystem() As GBasic.GFSystem
        Return GBasic.GGBasic.GB.FSystem
    End Function

    Private Shared Function Xdotool(ByVal args As String) As String
        Dim psi As New ProcessStartInfo("xdotool", args) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using p As Process = Process.Start(psi)
            ' ReadToEnd waits for the program to close its output. Trim removes the trailing
            ' newline so the result can be compared with window handle strings.
            Return p.StandardOutput.ReadToEnd().Trim()
        End Using
    End Function

#Region "Mail"
    Private Shared Function Mail(ByVal attachments As String, ByVal toList As String, Optional ByVal port As Integer = 0) As MSMailParam
        ' A port of 0 means the port from the SMTP_PORT variable.
        If port = 0 Then port = CInt(Environment.GetEnvironmentVariable("SMTP_PORT"))
        ' The GUID subject lets a test pick out its own message among everything in the maildir.
        ' The cc list holds an empty entry and the bcc list a blank first entry, so the send must
        ' skip both.
        Return New MSMailParam(Environment.GetEnvironmentVariable("SMTP_HOST"), port, toList, "Subject " & Guid.NewGuid().ToString(), "Body", attachments,
                               "cc1@example.test;;cc2@example.test", " ;bcc1@example.test;bcc2@example.test", "from@example.test", "", "", False, False)
    End Function

    <Fact>
    Public Sub SendToEMail_delivers_all_recipients_and_attachments_to_the_local_server()
        Dim a As String = Path.Combine(Tmp, "a.txt"), b As String = Path.Combine(Tmp, "b.txt")
        File.WriteAllText(a, "first")
        File.WriteAllText(b, "second")
        ' The attachment list has an empty entry and a trailing separator, and the recipient list
        ' has a blank entry. None of these may turn into a recipient or an attachment.
        Dim p As MSMailParam = Mail(a & ";;" & b & ";", "to1@example.test; ;to2@example.test")
        GGUI.SendToEMail(p)

        ' Single fails both when no message with this subject arrived and when it arrived twice.
        Dim msg As String = Mails().Select(Function(f) File.ReadAllText(f)).Single(Function(t) t.Contains(p.MSMail_Subject))
        Dim rcpt As String = Regex.Match(msg, "^X-RcptTo: (.*)$", RegexOptions.Multiline).Groups(1).Value
        ' The envelope holds the to, cc and bcc addresses in that order, with blank entries
        ' dropped.
        Assert.Equal("to1@example.test, to2@example.test, cc1@example.test, cc2@example.test, bcc1@example.test, bcc2@example.test", rcpt.Trim())
        Assert.Matches("(?m)^Cc: cc1@example.test, cc2@example.test", msg)
        ' Bcc addresses reach the server, but no Bcc header is written into the message.
        Assert.DoesNotMatch("(?m)^Bcc:", msg)
        ' Exactly two attachments, so the empty entries added none.
        Assert.Equal(2, Regex.Matches(msg, "content-disposition: attachment; filename=[ab]\.txt").Count)
    End Sub

    <Fact>
    Public Sub SendToEMail_sends_nothing_without_attachment_or_recipient_and_shows_a_failed_send()
        Dim a As String = Path.Combine(Tmp, "c.txt")
        File.WriteAllText(a, "third")
        Dim before As Integer = Mails().Length
        ' Without attachments or without recipients nothing is sent, and the maildir count stays
        ' the same.
        GGUI.SendToEMail(Mail("", "to1@example.test"))
        GGUI.SendToEMail(Mail(a, ""))
        Assert.Equal(before, Mails().Length)

        ' A port nothing listens on: the server is stopped.
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        ' Port 0 lets the system choose a free port. Stopping the listener frees it again, so the
        ' connection is refused.
        l.Start()
        Dim port As Integer = CType(l.LocalEndpoint, Net.IPEndPoint).Port
        l.Stop()
        ' The answer is registered before sending, because the error box is modal and would
        ' otherwise block the test.
        AnswerNextMsgBox(DialogResult.OK)
        GGUI.SendToEMail(Mail(a, "to1@example.test", port))
        ' The box text carries the exception's type name.
        Assert.Contains("SmtpException", MsgBoxText)
    End Sub

    <Fact>
    Public Sub frmMailMessage_single_mode_shows_the_fields_sends_only_with_sender_recipient_and_attachment_and_writes_them_back()
        GU()
        Dim p As New MSMailParam With {.MSMail_ToList = "to@example.test", .MSMail_ccList = "cc@example.test", .MSMail_bccList = "bcc@example.test",
                                       .MSMail_AttachmentName = "/tmp/a.pdf", .MSMail_Subject = "Report", .MSMail_Message = "Hello"}
        ' The mode must be set before ShowDialog, because the form reads it when it is shown.
        Dim frm As New frmMailMessage With {.MailParam = p, .mode = frmMailMessage.EmsgMode.ESingle}
        Dim shown As String = Nothing, sendStates As New List(Of Boolean), sendFont As String = Nothing
        OnShown("frmMailMessage", Sub(f)
                                      ' The sender was not set in the parameters, so the first
                                      ' field shows empty.
                                      shown = String.Join("|", {"txtFrom", "txtTo", "txtCC", "txtBCC", "txtAttachment", "txtSubject", "txtBody"}.Select(Function(n) Ctl(f, n).Text))
                                      Dim send As Control = Ctl(f, "cmdOK")
                                      sendFont = send.Font.Name
                                      sendStates.Add(send.Enabled)
                                      ' With the sender filled in, send becomes enabled. Each
                                      ' required field is then cleared and restored in turn, so
                                      ' only one requirement is missing at a time.
                                      Ctl(f, "txtFrom").Text = "me@example.test"
                                      sendStates.Add(send.Enabled)
                                      For Each name As String In {"txtTo", "txtAttachment"}
                                          Dim t As String = Ctl(f, name).Text
                                          Ctl(f, name).Text = ""
                                          sendStates.Add(send.Enabled)
                                          Ctl(f, name).Text = t
                                      Next
                                      ' Clearing CC and editing the subject leave send enabled, so
                                      ' neither is required.
                                      Ctl(f, "txtCC").Text = ""
                                      Ctl(f, "txtSubject").Text = "Edited"
                                      sendStates.Add(send.Enabled)
                                      ' Clicking OK inside the callback closes the dialog, and
                                      ' ShowDialog then returns OK.
                                      Click(f, "cmdOK")
                                  End Sub)
        Assert.Equal(DialogResult.OK, frm.ShowDialog())
        Assert.Equal("|to@example.test|cc@example.test|bcc@example.test|/tmp/a.pdf|Report|Hello", shown)
        Assert.Equal({False, True, False, False, True}, sendStates)
        ' The forms are drawn for Tahoma; a wider font leaves the 19-pixel buttons without a caption.
        Assert.Equal("Tahoma", sendFont)
        ' Closing with OK writes every field back into the same parameter object, including the
        ' emptied CC.
        Assert.Equal({"me@example.test", "to@example.test", "", "bcc@example.test", "/tmp/a.pdf", "Edited", "Hello"},
                     {p.MSMail_From, p.MSMail_ToList, p.MSMail_ccList, p.MSMail_bccList, p.MSMail_AttachmentName, p.MSMail_Subject, p.MSMail_Message})
    End Sub

    <Fact>
    Public Sub frmMailMessage_multiple_mode_locks_sender_recipient_and_attachment()
        GU()
        Dim p As New MSMailParam With {.MSMail_ToList = "to@example.test", .MSMail_AttachmentName = "/tmp/a.pdf", .MSMail_Subject = "Report"}
        Dim frm As New frmMailMessage With {.MailParam = p, .mode = frmMailMessage.EmsgMode.EMultiple}
        Dim state As String = Nothing
        OnShown("frmMailMessage", Sub(f)
                                      ' Records each control's enabled state and text, so that
                                      ' locked and cleared fields both show.
                                      state = String.Join("|", {"txtFrom", "txtTo", "txtAttachment", "txtSubject", "cmdOK"}.Select(Function(n) Ctl(f, n).Enabled & ":" & Ctl(f, n).Text))
                                      Click(f, "cmdCancel")
                                  End Sub)
        Assert.Equal(DialogResult.Cancel, frm.ShowDialog())
        ' From, To and Attachment are disabled and empty even though the parameters hold a
        ' recipient and an attachment. StartsWith leaves the send button's caption unchecked.
        Assert.StartsWith("False:|False:|False:|True:Report|True:", state)
    End Sub
#End Region

#Region "Printing"
    ''' <summary> The MediaBox of the next PDF the printer writes that is not in before; its text goes to content. </summary>
    Private Shared Function Printed(ByVal before As String(), ByRef content As String) As String
        ' Code page 28591 maps each byte to one character, so the binary PDF can be searched as
        ' text without decoding errors.
        Dim latin1 As Text.Encoding = Text.Encoding.GetEncoding(28591), pdf As String = Nothing
        Assert.True(WaitFor(Function()
                                pdf = Directory.GetFiles(PdfDir).Except(before).FirstOrDefault()
                                ' A file counts only once it ends with %%EOF, so a PDF still being
                                ' written is not read.
                                Return pdf IsNot Nothing AndAlso File.ReadAllText(pdf, latin1).TrimEnd().EndsWith("%%EOF")
                            End Function))
        content = PdfText(pdf)
        ' The MediaBox gives the page width and height; swapped values mean landscape.
        Return Regex.Match(File.ReadAllText(pdf, latin1), "/MediaBox\s*\[[^]]*\]").Value
    End Function

    <Fact>
    Public Sub PrintText_prints_every_line_once_on_the_default_or_a_named_printer_in_portrait_or_landscape()
        ' The regex later pulls out each "Line n", so a lost, repeated or reordered line changes
        ' the joined string.
        Dim text As String = String.Join(vbCrLf, Enumerable.Range(1, 150).Select(Function(i) "Line " & i))
        Dim font As New Font(FontFamily.GenericMonospace, 12)
        ' Prints, checks that every line arrived once and in order, and gives the page's MediaBox.
        Dim printedBox As Func(Of Action, String) = Function(print)
                                                        Dim before As String() = Directory.GetFiles(PdfDir)
                                                        print()
                                                        Dim printedText As String = Nothing, box As String = Printed(before, printedText)
                                                        Assert.Equal(text.Replace(vbCrLf, " "), String.Join(" ", Regex.Matches(printedText, "Line \d+").Cast(Of Match)().Select(Function(m) m.Value)))
                                                        Return box
                                                    End Function
        ' The default printer in portrait, and PrintText reports success.
        Assert.Equal("/MediaBox [0 0 595 841]", printedBox(Sub() Assert.True(GGUI.PrintText(text, font))))
        ' The True argument turns the named printer's page to landscape, which swaps the box's
        ' width and height.
        Assert.Equal("/MediaBox [0 0 841 595]", printedBox(Sub() GGUI.PrintText(text, font, "PDF", True)))
        ' The PrinterSettings overload prints in portrait on the printer it names.
        Assert.Equal("/MediaBox [0 0 595 841]", printedBox(Sub() GGUI.PrintText(text, font, New Drawing.Printing.PrinterSettings With {.PrinterName = "PDF"})))
    End Sub

    <Fact>
    Public Sub PrintText_on_an_unknown_printer_shows_the_printing_failed_message()
        GU()
        AnswerNextMsgBox(DialogResult.OK)
        GGUI.PrintText("Some text", New Font(FontFamily.GenericMonospace, 12), "NoSuchPrinter")
        ' StartsWith allows more text after the translated message.
        Assert.StartsWith(GU.Translator.GetGlobalMessage(GDeclaration.EGGUIDglobalMessages.EGUPrintingFailed), MsgBoxText)
    End Sub

    <Fact>
    Public Sub ShowPrintList_Print_returns_ToPrinter_with_the_chosen_index()
        Dim destination As GReportViewer.DestinationEnum, item As String = Nothing, printEnabled As Boolean, icon As Bitmap = Nothing
        OnShown("frmPrintList", Sub(f)
                                    ' Selecting a line enables the print button.
                                    DirectCast(Ctl(f, "lstChoices"), ListBox).SelectedIndex = 1
                                    printEnabled = Ctl(f, "cmdPrint").Enabled
                                    icon = DirectCast(DirectCast(Ctl(f, "cmdPrint"), Button).Image, Bitmap)
                                    Click(f, "cmdPrint")
                                End Sub)
        GU.ShowPrintList({"Sales", "Stock", "Cash"}, destination, item)
        Assert.True(printEnabled)
        ' The image-only button's placeholder is drawn: its frame differs from its inside.
        Assert.NotEqual(icon.GetPixel(0, 0), icon.GetPixel(8, 8))
        Assert.Equal(GReportViewer.DestinationEnum.ToPrinter, destination)
        ' The chosen index comes back as text, "1", not as the line's label.
        Assert.Equal("1", item)
    End Sub
#End Region

#Region "Desktop shell"
    ''' <summary>
    ''' Installs the named program files (GuiKTReader under GLocalPath, the others in the program's
    ''' folder), runs CreateAllShortcuts and reads the desktop's shortcuts (path under the product
    ''' folder, text), whose icons must exist and which the programs folder must hold too; then
    ''' DeleteAllShortcuts must remove both folders. The program files, and the icons written to
    ''' the library's Picture folder, are removed.
    ''' </summary>
    Private Shared Function ShortcutsMade(ByVal ParamArray exeNames As String()) As Dictionary(Of String, String)
        Dim gb As GBasic.GGBasic = GBasic.GGBasic.GB, product As String = New GPLApplication.GGPLApplication().GetProductName
        Dim desktop As String = Path.Combine(gb.FSystem.SysSpecialFolder.GetDesktopDirectoryCommon(False), product)
        Dim programs As String = Path.Combine(gb.FSystem.SysSpecialFolder.GetProgramsCommon(False), product)
        ' GuiKTReader sits in its own folder under GLocalPath; every other program sits beside the
        ' running executable.
        Dim exes As String() = exeNames.Select(Function(n) If(n = "GuiKTReader", Path.Combine(gb.GLocalPath, n, n), Path.Combine(GBasic.GGBasic.GetExePath(), n)) & ".exe").ToArray()
        ' Takes a snapshot of the existing icons, so the cleanup deletes only icons that this run
        ' wrote.
        Dim picture As String = Path.Combine(gb.G7Path, "Picture"), icons As String() = Directory.GetFiles(picture)
        GU()
        Try
            For Each exe As String In exes
                Directory.CreateDirectory(Path.GetDirectoryName(exe))
                ' An empty file is enough, because only the file's presence is checked.
                File.WriteAllText(exe, "")
            Next
            Assert.True(GShortcut.CreateAllShortcuts())
            ' Keys are paths relative to the desktop product folder, such as
            ' Tools\Information.lnk.
            Dim made As Dictionary(Of String, String) = Directory.GetFiles(desktop, "*.lnk", SearchOption.AllDirectories).ToDictionary(Function(f) f.Substring(desktop.Length + 1), Function(f) File.ReadAllText(f))
            For Each link As KeyValuePair(Of String, String) In made
                Assert.Equal(link.Value, File.ReadAllText(Path.Combine(programs, link.Key)))
                ' TrimEnd drops a carriage return that the multiline match leaves at the line end.
                Assert.True(File.Exists(Regex.Match(link.Value, "(?m)^IconPath=(.+)$").Groups(1).Value.TrimEnd()))
            Next
            Assert.Equal(made.Count, Directory.GetFiles(programs, "*.lnk", SearchOption.AllDirectories).Length)
            Assert.True(GShortcut.DeleteAllShortcuts())
            ' Both folders must be gone, not merely emptied.
            Assert.False(Directory.Exists(desktop) OrElse Directory.Exists(programs))
            Return made
        Finally
            For Each exe As String In exes
                File.Delete(exe)
            Next
            For Each icon As String In Directory.GetFiles(picture).Except(icons)
                File.Delete(icon)
            Next
        End Try
    End Function

    <Fact>
    Public Sub CreateAllShortcuts_makes_a_shortcut_and_icon_per_installed_program_and_DeleteAllShortcuts_removes_them()
        Dim gb As GBasic.GGBasic = GBasic.GGBasic.GB, exeDir As String = GBasic.GGBasic.GetExePath()
        ' A central setup with the old cash desk: Article and Sale, not Inventory and CashDesk.
        Dim made As Dictionary(Of String, String) = ShortcutsMade("GuiData", "GuiGArticle", "GuiInventory", "GuiSale", "GuiCashDesk", "GuiInfo", "GuiKTReader")
        ' Inventory and CashDesk are installed but get no shortcut. The sale program gets two,
        ' Sale and AdjustSale, and Information and KTReader go into a Tools subfolder.
        Assert.Equal({"AdjustSale.lnk", "Article.lnk", "GData.lnk", "Sale.lnk", Path.Combine("Tools", "Information.lnk"), Path.Combine("Tools", "KTReader.lnk")}, made.Keys.OrderBy(Function(k) k))
        ' A shortcut is a [Shortcut] section with target, working directory, arguments and icon
        ' lines, ending with a line break.
        Assert.Equal(String.Join(Environment.NewLine, {"[Shortcut]", "Target=" & Path.Combine(exeDir, "GuiSale.exe"), "WorkingDirectory=" & exeDir, "Arguments=adj",
                                                      "IconPath=" & Path.Combine(gb.G7Path, "Picture", "AdjustSale.ico"), ""}), made("AdjustSale.lnk"))
        Assert.Contains("Target=" & Path.Combine(gb.GLocalPath, "GuiKTReader", "GuiKTReader.exe"), made(Path.Combine("Tools", "KTReader.lnk")))
    End Sub

    <Fact>
    Public Sub CreateAllShortcuts_follows_the_new_cash_desk_and_the_setup_type()
        Dim programs As String() = {"GuiData", "GuiGArticle", "GuiInventory", "GuiSale", "GuiCashDesk", "GuiGClient"}
        Try
            ' New cash desk: Inventory and CashDesk, not Article and Sale.
            Environment.SetEnvironmentVariable("NEWCASHDESK", "1")
            Assert.Equal({"CashDesk.lnk", "GClient.lnk", "GData.lnk", "Inventory.lnk"}, ShortcutsMade(programs).Keys.OrderBy(Function(k) k))
            ' Cash-desk setup: no central program.
            Microsoft.Win32.Registry.Users.CreateSubKey(".Default\Software\IXNOREL\Installation").SetValue("SetupType", "Sale")
            Assert.Equal({"CashDesk.lnk", "GClient.lnk"}, ShortcutsMade(programs).Keys.OrderBy(Function(k) k))
        Finally
            ' Resets both settings, so later tests see the central setup again. Passing False
            ' makes DeleteSubKeyTree ignore a key that is missing.
            Environment.SetEnvironmentVariable("NEWCASHDESK", Nothing)
            Microsoft.Win32.Registry.Users.DeleteSubKeyTree(".Default\Software\IXNOREL", False)
        End Try
    End Sub

    <Fact>
    Public Sub GCalculate_Show_starts_then_focuses_the_calculator_and_Hide_closes_it()
        GU()
        ' The calculator window is found by its caption, which comes from the message catalogue.
        Dim caption As String = GU.MMessage.FindMessage(3, 0), h As Integer
        GCalculate.Show()
        ' Show returns before the window exists, so the test polls for it.
        Assert.True(WaitFor(Function()
                                h = FSystem().FindWindowByName(Nothing, caption)
                                Return h <> 0
                            End Function))
        Using other As New Form
            other.Show()
            ' Moves focus to another form, so the second Show has to bring the calculator back.
            Xdotool("windowfocus " & other.Handle.ToInt32())
            Assert.NotEqual(h.ToString(), Xdotool("getwindowfocus"))
            GCalculate.Show()
            Assert.Equal(h.ToString(), Xdotool("getwindowfocus"))
            ' The anchored search must return this one handle; a second calculator window would
            ' add another line.
            Assert.Equal(h.ToString(), Xdotool("search --name ^" & caption & "$"))
        End Using
        GCalculate.Hide()
        ' Hide closes the window, and the polling ends once no window has that caption.
        Assert.True(WaitFor(Function() FSystem().FindWindowByName(Nothing, caption) = 0))
    End Sub

    <Fact>
    Public Sub frmError_log_button_opens_the_log()
        GU()
        Dim log As String = Path.Combine(Tmp, "log.txt"), h As Integer
        File.WriteAllText(log, "A logged line")
        Dim err As New GBasic.GError
        err.InitWithString("It failed", GBasic.GDeclaration.EErrorLevel.ErrorLevel, "GTest", "Run", "", "", 0, "")
        OnShown("frmError", Sub(f)
                                Click(f, "cmdViewLog")
                                WaitFor(Function()
                                            ' The log opens in a window whose title is the log's
                                            ' path.
                                            h = FSystem().FindWindowByName(Nothing, log)
                                            Return h <> 0
                                        End Function)
                                ' Closing the error form ends Display's modal wait.
                                f.Close()
                            End Sub)
        GErrorMessage.Display(err, True, log)
        Assert.NotEqual(0, h)
        ' Closes the opened log window so that it does not outlast the test.
        FSystem().CloseWindow(h)
    End Sub

    <Fact>
    Public Sub frmLogViewer_lists_the_runs_newest_first_shows_a_log_and_deletes_a_run_after_OK()
        GU()
        ' A unique caller name gives the test its own History folder.
        Dim caller As String = "Test" & Guid.NewGuid().ToString("N")
        Dim root As String = Path.Combine(GBasic.GGBasic.GB.GPath, "History", caller)
        ' Two run folders with digit names and one folder named otherwise; only the first two
        ' should be listed.
        For Each run As String In {"20240102030405", "20240305060708", "notarun"}
            Directory.CreateDirectory(Path.Combine(root, run))
            File.WriteAllText(Path.Combine(root, run, "log.txt"), "log of " & run)
        Next
        Dim codes As String() = Nothing, shownLog As String = Nothing
        OnShown("frmLogViewer", Sub(f)
                                    Dim lst As ListBox = DirectCast(Ctl(f, "lstDate"), ListBox)
                                    codes = lst.Items.Cast(Of GBasic.GItem).Select(Function(i) i.Code).ToArray()
                                    ' Index 0 is the newest run, because the list shows the larger
                                    ' name first.
                                    lst.SelectedIndex = 0
                                    Click(f, "cmdShow")
                                    shownLog = Ctl(f, "txtLog").Text
                                    ' The answer is registered before Reset, because Reset asks
                                    ' for confirmation in a message box.
                                    AnswerNextMsgBox(DialogResult.OK)
                                    Click(f, "cmdReset")
                                    f.Close()
                                End Sub)
        Try
            Dim viewer As New frmLogViewer With {.Caller = caller, .Title = "Runs"}
            viewer.ShowDialog()
            Assert.Equal({"20240305060708", "20240102030405"}, codes)
            Assert.Equal("log of 20240305060708", shownLog)
            ' Only the selected run's folder is deleted; the older run and the other folder
            ' remain.
            Assert.Equal({"20240102030405", "notarun"}, Directory.GetDirectories(root).Select(Function(d) Path.GetFileName(d)).OrderBy(Function(d) d))
        Finally
            ' Removes the whole caller folder even if an assertion failed.
            Directory.Delete(root, True)
        End Try
    End Sub
#End Region
End Class
