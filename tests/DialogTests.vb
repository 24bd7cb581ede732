Imports GUI
Imports GBasic

''' <summary> GGUI's dialogs, driven as a user would while the caller waits on them. </summary>
Public Class DialogTests
    ''' <summary>
    ''' xUnit builds a new instance for each test, so GU() runs before every test in this class.
    ''' </summary>
    Public Sub New()
        GU()
    End Sub

    ''' <summary>
    ''' The Date literals passed here are month/day/year, so #5/6/2024# is 6 May 2024.
    ''' </summary>
    Private Shared Function At(ByVal value As Date) As GBDate
        Return New GBDate(value)
    End Function

    <Fact>
    Public Sub Init_loads_the_catalogue_named_in_GUI_ini()
        ' These look up the global OK text and entry 0 of the frmPeriod domain. Both texts are
        ' expected to come from the catalogue loaded before the test.
        Assert.Equal("OK", GU.MMessage.FindMessage(EGUIDomain.EGUIDglobalMessages, EGGUIDglobalMessages.EGUOK))
        Assert.Equal("Period", GU.MMessage.FindMessage(EGUIDomain.EGUIDfrmPeriod, 0))
    End Sub

    <Fact>
    Public Sub AskDate_gives_the_date_on_OK_and_refuses_one_out_of_range()
        Dim d As GBDate = At(#1/1/2020#)
        Dim canceled As New GBBoolean
        Dim okOutOfRange As Boolean = True
        ' The handler is registered before AskDate because AskDate returns only once its dialog
        ' closes. The handler plays the user.
        OnShown("frmDate", Sub(f)
                               ' 1 Feb 2025 lies past the 2024 upper bound, so OK is expected to
                               ' be disabled. Dates are typed through DateFormatString so they
                               ' match the mask's format.
                               Ctl(f, "mskDate").Text = At(#2/1/2025#).DateFormatString()
                               okOutOfRange = Ctl(f, "cmdOK").Enabled
                               Ctl(f, "mskDate").Text = At(#5/6/2024#).DateFormatString()
                               Click(f, "cmdOK")
                           End Sub)
        GU.AskDate(d, At(#1/1/2024#), At(#12/31/2024#), canceled, "Day:", "Pick")
        Assert.False(okOutOfRange)
        Assert.False(canceled.Value)
        ' The date chosen in the dialog, 6 May 2024, replaces 1 Jan 2020 in d.
        Assert.Equal(#5/6/2024#, d.Value)

        ' Cancel sets canceled and leaves d at 6 May 2024. The prompt and title arguments are left
        ' out here.
        OnShown("frmDate", Sub(f) Click(f, "cmdCancel"))
        GU.AskDate(d, At(#1/1/2024#), At(#12/31/2024#), canceled)
        Assert.True(canceled.Value)
        Assert.Equal(#5/6/2024#, d.Value)
    End Sub

    <Fact>
    Public Sub AskAmount_gives_the_amount_only_on_OK()
        Dim amount As New GBDouble
        OnShown("frmAmount", Sub(f)
                                 Ctl(f, "mskAmount").Text = "12.5"
                                 Click(f, "cmdOK")
                             End Sub)
        ' OK makes AskAmount return DialogResult.OK and read 12.5 from the mask into amount.
        Assert.Equal(DialogResult.OK, GU.AskAmount(amount, "", "", "", Nothing))
        Assert.Equal(12.5, amount.Value)

        ' 99 is typed but the dialog is cancelled, so amount keeps 12.5.
        OnShown("frmAmount", Sub(f)
                                 Ctl(f, "mskAmount").Text = "99"
                                 Click(f, "cmdCancel")
                             End Sub)
        Assert.Equal(DialogResult.Cancel, GU.AskAmount(amount, "", "", "", Nothing))
        Assert.Equal(12.5, amount.Value)
    End Sub

    <Fact>
    Public Sub AskPeriod_gives_the_two_dates_and_refuses_an_end_before_the_start()
        Dim d1 As GBDate = At(#1/1/2020#), d2 As GBDate = At(#1/1/2020#)
        Dim canceled As New GBBoolean
        Dim okReversed As Boolean = True, labelsClear As Boolean
        OnShown("frmPeriod", Sub(f)
                                 ' Each label must end to the left of its date mask, so its text
                                 ' does not run into the input.
                                 labelsClear = Ctl(f, "lblDate1").Right <= Ctl(f, "mskDate1").Left AndAlso Ctl(f, "lblDate2").Right <= Ctl(f, "mskDate2").Left
                                 Ctl(f, "mskDate1").Text = At(#3/9/2024#).DateFormatString()
                                 ' An end date of 2 Mar before a start of 9 Mar must disable OK.
                                 Ctl(f, "mskDate2").Text = At(#3/2/2024#).DateFormatString()
                                 okReversed = Ctl(f, "cmdOK").Enabled
                                 ' Swapping the dates makes the period valid, and OK then writes
                                 ' both dates into d1 and d2.
                                 Ctl(f, "mskDate1").Text = At(#3/2/2024#).DateFormatString()
                                 Ctl(f, "mskDate2").Text = At(#3/9/2024#).DateFormatString()
                                 Click(f, "cmdOK")
                             End Sub)
        GU.AskPeriod(d1, d2, At(#1/1/2024#), At(#12/31/2024#), canceled, "")
        Assert.True(labelsClear)
        Assert.False(okReversed)
        Assert.False(canceled.Value)
        Assert.Equal(#3/2/2024#, d1.Value)
        Assert.Equal(#3/9/2024#, d2.Value)
    End Sub

    <Fact>
    Public Sub AskChoice_gives_the_checked_choice()
        ' -1 is no valid index, so a 2 afterwards can only come from the dialog.
        Dim choice As Integer = -1
        OnShown("FrmRadioList", Sub(f)
                                    ' The radio buttons in pnlChoices are expected in list order,
                                    ' so checking the third one gives index 2.
                                    DirectCast(Ctl(f, "pnlChoices").Controls(2), RadioButton).Checked = True
                                    Click(f, "cmdOK")
                                End Sub)
        Assert.Equal(DialogResult.OK, GU.AskChoice(New List(Of String) From {"a", "b", "c"}, "T", Nothing, 1, choice))
        Assert.Equal(2, choice)
    End Sub

    <Fact>
    Public Sub AskLinkEditionMode_offers_the_possible_modes_and_gives_the_chosen_one()
        ' The mode starts at one that is not offered, so the ClearOldAndAddNew checked at the end
        ' can only come from the dialog.
        Dim mode As ELinkEditionMode = ELinkEditionMode.AddNewAndUpdateOld
        Dim offered As New List(Of String)
        OnShown("FrmRadioList", Sub(f)
                                    Dim opts As Control.ControlCollection = Ctl(f, "pnlChoices").Controls
                                    For Each c As RadioButton In opts
                                        ' An asterisk marks the button that was checked on
                                        ' opening. Only the default, AddNewAndPreserveOld, is
                                        ' expected to carry one.
                                        offered.Add(c.Text & If(c.Checked, "*", ""))
                                    Next
                                    DirectCast(opts(0), RadioButton).Checked = True
                                    Click(f, "cmdOK")
                                End Sub)
        ' The first argument is a flag mask. Only the two modes in it are offered, in the order of
        ' the expected texts.
        Dim r As DialogResult = GU.AskLinkEditionMode(ELinkEditionMode.ClearOldAndAddNew Or ELinkEditionMode.AddNewAndPreserveOld, "Links", Nothing, ELinkEditionMode.AddNewAndPreserveOld, mode)
        Assert.Equal(DialogResult.OK, r)
        Assert.Equal({"Clear the old links and add the new ones", "Add the new links and keep the old ones*"}, offered.ToArray())
        Assert.Equal(ELinkEditionMode.ClearOldAndAddNew, mode)
    End Sub

    <Fact>
    Public Sub AskItems_filters_selects_the_defaults_and_gives_the_empty_line_as_Nothing()
        Dim p As New AskItemsParams With {.List = New List(Of String) From {"Apple", "Banana", "Cherry"}, .AllowEmptyLine = True,
            .DefaultSelectedItems = New List(Of String) From {"Cherry"}, .ShowFilter = True, .SelectionMode = SelectionMode.MultiSimple}
        Dim shown As New List(Of String)
        Dim selected As New List(Of Object), buttonsShown As Boolean
        OnShown("frmItemList", Sub(f)
                                   ' Panel1 must be at least as tall as the bottom of cmdOK, so
                                   ' the buttons are not cut off.
                                   buttonsShown = Ctl(f, "Panel1").Height >= Ctl(f, "cmdOK").Bottom
                                   Dim lst As ListBox = DirectCast(Ctl(f, "myListBox"), ListBox)
                                   ' This is read before filtering, when only the default, Cherry,
                                   ' is selected.
                                   selected.AddRange(lst.SelectedItems.Cast(Of Object))
                                   ' The filter is expected to ignore the surrounding spaces and
                                   ' case. "AN" keeps Banana, drops Apple and Cherry, and still
                                   ' keeps the empty line first.
                                   Ctl(f, "txtFilter").Text = " AN "
                                   shown.AddRange(lst.Items.Cast(Of String))
                                   lst.SetSelected(0, True)
                                   ' With MultiSimple both lines stay selected. Cherry, filtered
                                   ' out, does not reach the result.
                                   lst.SetSelected(1, True)
                                   Click(f, "cmdOK")
                               End Sub)
        Dim result As Object() = GU.AskItems(p)
        Assert.True(buttonsShown)
        Assert.Equal({"Cherry"}, selected.ToArray())
        Assert.Equal({"", "Banana"}, shown.ToArray())
        ' The empty line comes back as Nothing rather than as an empty string, followed by Banana.
        Assert.Equal(New Object() {Nothing, "Banana"}, result)
    End Sub

    <Fact>
    Public Sub AskInteger_refuses_a_value_out_of_range()
        Dim value As Integer = 7
        Dim okOut As Boolean = True
        OnShown("frmInteger", Sub(f)
                                  ' 401 is past the maximum of 400, so OK must be disabled. 42 is
                                  ' then within range.
                                  Ctl(f, "txtValue").Text = "401"
                                  okOut = Ctl(f, "cmdOK").Enabled
                                  Ctl(f, "txtValue").Text = "42"
                                  Click(f, "cmdOK")
                              End Sub)
        ' On OK, AskInteger returns OK and writes 42 over the starting 7.
        Assert.Equal(DialogResult.OK, GU.AskInteger(0, 400, value, "Zoom", "Z"))
        Assert.False(okOut)
        Assert.Equal(42, value)
    End Sub

    <Fact>
    Public Sub ShowDeleteList_lists_the_links_and_gives_the_check_box_back()
        Dim del As New GDeleteList With {.ObjectCode = "ART1", .ShowCheckBox = True, .CheckBoxlabel = "Also history"}
        ' The links go in as strings of a Collection and are expected as the list's items in the
        ' same order.
        Dim links As New Collection
        links.Add("Invoice 12")
        links.Add("Order 3")
        Dim items As New List(Of String)
        OnShown("frmDeleteList", Sub(f)
                                     items.AddRange(DirectCast(Ctl(f, "lst"), ListBox).Items.Cast(Of String))
                                     ' The list label is built from ObjectCode, ART1.
                                     items.Add(Ctl(f, "lblList").Text)
                                     DirectCast(Ctl(f, "chkOption"), CheckBox).Checked = True
                                     ' cmdDelete closes the dialog with OK, and the checked box
                                     ' comes back through Checked.
                                     Click(f, "cmdDelete")
                                 End Sub)
        Assert.Equal(DialogResult.OK, GU.ShowDeleteList(del, links))
        Assert.Equal({"Invoice 12", "Order 3", "Links of the object ART1"}, items.ToArray())
        Assert.True(del.Checked)
    End Sub

    <Fact>
    Public Sub GDeleteList_shows_its_items_padded_and_refuses_delete_when_disabled()
        ' Tabul 6 pads the part before the colon to six characters, so AB plus four spaces gives
        ' "AB    :Foo".
        Dim del As New GDeleteList With {.Tabul = 6}
        Dim s As String = "AB:Foo"
        ' AddItem writes the padded text back into s, which is why s itself is compared
        ' afterwards.
        del.AddItem(s)
        del.Init()
        ' EnableDelete is set after Init and is still expected to disable cmdDelete when the form
        ' shows.
        del.EnableDelete = False
        Dim deleteEnabled As Boolean = True
        Dim item As String = ""
        OnShown("frmDeleteList", Sub(f)
                                     deleteEnabled = Ctl(f, "cmdDelete").Enabled
                                     item = CStr(DirectCast(Ctl(f, "lst"), ListBox).Items(0))
                                     Click(f, "cmdCancel")
                                 End Sub)
        ' Cancel makes Show return Cancel.
        Assert.Equal(DialogResult.Cancel, del.Show())
        Assert.Equal("AB    :Foo", s)
        Assert.Equal(s, item)
        Assert.False(deleteEnabled)
    End Sub

    <Fact>
    Public Sub ShowDay_gives_the_chosen_day_within_the_bounds()
        ' The starting day, 15 Jun, lies within the June bounds and is expected as the picker's
        ' first value.
        Dim day As GBDate = At(#6/15/2024#)
        Dim canceled As New GBBoolean
        Dim bounds As String = ""
        OnShown("frmDay", Sub(f)
                              Dim dtp As DateTimePicker = DirectCast(Ctl(f, "dtpDay"), DateTimePicker)
                              ' The yyyyMMdd format keeps the check independent of the culture's
                              ' date format.
                              bounds = dtp.MinDate.ToString("yyyyMMdd") & "-" & dtp.MaxDate.ToString("yyyyMMdd") & "-" & dtp.Value.ToString("yyyyMMdd")
                              dtp.Value = #6/20/2024#
                              Click(f, "cmdOK")
                          End Sub)
        ' The picker's minimum and maximum come from the two bounds, and the picked 20 Jun
        ' replaces day.
        GU.ShowDay(At(#6/1/2024#), At(#6/30/2024#), day, canceled)
        Assert.Equal("20240601-20240630-20240615", bounds)
        Assert.False(canceled.Value)
        Assert.Equal(#6/20/2024#, day.Value)
    End Sub

    <Fact>
    Public Sub ShowAbout_names_the_application()
        Dim name As String = ""
        OnShown("frmAbout", Sub(f)
                                ' Only the first word of the version label is kept, so the check
                                ' does not depend on the version number.
                                name = f.Text & "|" & Ctl(f, "lblProductName").Text & "|" & Ctl(f, "lblVersion").Text.Split(" "c)(0)
                                Click(f, "cmdOK")
                            End Sub)
        ' In the GPLApplication stub the application name is the enum's name, hence Invoicing.
        GU.ShowAbout(GPLApplication.ApplicationEnum.Invoicing)
        Assert.Equal("About|Invoicing|Version", name)
    End Sub

    <Fact>
    Public Sub ShowConfirm_answers_by_the_button_pressed()
        Dim answers As New List(Of EButtonOutput)
        For Each button As String In {"cmdOK", "cmdAllOK", "cmdCancel"}
            ' The answer is reset on each pass. EBOAllOk is both the start value and the cmdAllOK
            ' answer, so only the other two cases show a write.
            Dim answer As EButtonOutput = EButtonOutput.EBOAllOk
            Dim question As String = ""
            OnShown("frmConfirm", Sub(f)
                                      question = Ctl(f, "Label").Text
                                      ' The lambda captures this pass's button, so each dialog
                                      ' clicks a different one.
                                      Click(f, button)
                                  End Sub)
            GU.ShowConfirm(Nothing, "Go on?", answer)
            Assert.Equal("Go on?", question)
            answers.Add(answer)
        Next
        ' cmdCancel is expected to give EBONone.
        Assert.Equal({EButtonOutput.EBOOk, EButtonOutput.EBOAllOk, EButtonOutput.EBONone}, answers.ToArray())
    End Sub

    <Fact>
    Public Sub ShowSplash_shows_until_UnloadSplash()
        ' Unlike the dialogs, ShowSplash returns while its form stays open, so no handler is
        ' needed and the form is found among the open forms.
        GU.ShowSplash(GPLApplication.ApplicationEnum.Sale)
        Dim splash As Form = Application.OpenForms("frmSplash")
        Assert.True(splash.Visible)
        Assert.Equal(GPLApplication.GetApplicationName(GPLApplication.ApplicationEnum.Sale), Ctl(splash, "lblProductName").Text)
        Assert.StartsWith("Version ", Ctl(splash, "lblVersion").Text)
        Assert.Equal(GPLApplication.GetProtectionLaw(), Ctl(splash, "lblCopyright").Text)
        ' UnloadSplash must dispose the splash form, not just hide it.
        GU.UnloadSplash()
        Assert.True(splash.IsDisposed)
    End Sub

    <Fact>
    Public Sub ShowPrintList_gives_the_chosen_item_or_an_empty_one_on_cancel()
        ' The destination starts at ToPrinter, and cmdShow is expected to switch it to ToWindow.
        Dim destination As GReportViewer.DestinationEnum = GReportViewer.DestinationEnum.ToPrinter
        Dim item As String = Nothing
        OnShown("frmPrintList", Sub(f)
                                    DirectCast(Ctl(f, "lstChoices"), ListBox).SelectedIndex = 1
                                    Click(f, "cmdShow")
                                End Sub)
        ' The chosen item comes back as its index in text form, "1" for Stock.
        GU.ShowPrintList({"Sales", "Stock"}, destination, item)
        Assert.Equal("1", item)
        Assert.Equal(GReportViewer.DestinationEnum.ToWindow, destination)

        OnShown("frmPrintList", Sub(f) Click(f, "cmdCancel"))
        ' Cancel sets item to an empty string.
        GU.ShowPrintList({"Sales", "Stock"}, destination, item)
        Assert.Equal("", item)
    End Sub

    <Fact>
    Public Sub GInputBox_gives_the_value_only_on_OK()
        Dim value As String = "old"
        OnShown("frmInputComment", Sub(f)
                                       ' The default passed last is shown in the text box on
                                       ' opening.
                                       Assert.Equal("def", Ctl(f, "txtValue").Text)
                                       Ctl(f, "txtValue").Text = "new"
                                       Click(f, "cmdOK")
                                   End Sub)
        ' InputValue returns True on OK and writes the text into value.
        Assert.True(New GInputBox().InputValue("Search", "Text:", value, "def"))
        Assert.Equal("new", value)

        OnShown("frmInputComment", Sub(f)
                                       Ctl(f, "txtValue").Text = "other"
                                       Click(f, "cmdCancel")
                                   End Sub)
        ' On cancel InputValue returns False, and value keeps "new" although "other" was typed.
        Assert.False(New GInputBox().InputValue("Search", "Text:", value, ""))
        Assert.Equal("new", value)
    End Sub

    <Fact>
    Public Sub GPassword_gives_login_and_password_on_OK()
        Dim p As New GPassword With {.Login = "old"}
        Dim caption As String = Nothing
        OnShown("frmPassword", Sub(f)
                                   ' The third argument of Show becomes the form's caption.
                                   caption = f.Text
                                   Ctl(f, "txtLogin").Text = "anna"
                                   Ctl(f, "mskPassword").Text = "secret"
                                   Click(f, "cmdOK")
                               End Sub)
        Assert.Equal(DialogResult.OK, p.Show(True, False, "Sign in to Sales"))
        Assert.Equal("Sign in to Sales", caption)
        ' canceled stays False after OK, and the typed login and password come back through the
        ' properties.
        Assert.False(p.canceled)
        Assert.Equal("anna", p.Login)
        Assert.Equal("secret", p.Password)
    End Sub

    <Fact>
    Public Sub GPassword_refuses_a_change_whose_two_new_passwords_differ()
        Dim p As New GPassword With {.Login = "anna"}
        Dim refused As String = "", caption As String = Nothing
        OnShown("frmPassword", Sub(f)
                                   caption = f.Text
                                   ' cmdChange is clicked before the fields are filled. Changed is
                                   ' expected to be True at the end even though the change is
                                   ' refused and the form cancelled.
                                   Click(f, "cmdChange")
                                   Ctl(f, "mskPassword").Text = "secret"
                                   Ctl(f, "mskNew1").Text = "one"
                                   Ctl(f, "mskNew2").Text = "two"
                                   ' This is registered inside the handler, before clicking OK,
                                   ' because the refusal message box blocks the click until it
                                   ' closes.
                                   OnShown("MessageBoxForm", Sub(m)
                                                                 refused = m.Text & "|" & MsgText(m)
                                                                 m.Close()
                                                             End Sub)
                                   Click(f, "cmdOK")
                                   ' After the refusal the password form stays open.
                                   Assert.True(f.Visible)
                                   Click(f, "cmdCancel")
                               End Sub)
        ' Without a caption argument the form is titled Password.
        Assert.Equal(DialogResult.Cancel, p.Show(True, True))
        Assert.Equal("Password", caption)
        Assert.Equal("Invalid password|The two new passwords are not the same.", refused)
        Assert.True(p.canceled)
        Assert.True(p.Changed)
        ' Cancel leaves Password empty although "secret" was typed.
        Assert.Equal("", p.Password)
    End Sub

    ''' <summary>
    ''' This builds a GError with the message "Disk full" and the class GExport. info becomes the
    ''' Information line of the message boxes, and an empty info leaves that line out.
    ''' </summary>
    Private Shared Function NewError(ByVal level As EErrorLevel, ByVal info As String) As GError
        Dim e As New GError
        e.InitWithString("Disk full", level, "GExport", "Run", info, "IO", 28, "")
        Return e
    End Function

    <Fact>
    Public Sub GErrorMessage_Display_with_details_shows_the_error_form()
        Dim shown As String = ""
        OnShown("frmError", Sub(f)
                                ' cmdDetail is clicked first so the detail frame is visible when
                                ' the texts are read.
                                Click(f, "cmdDetail")
                                ' lblClass holds "Class:" and two spaces before the class name,
                                ' and the attention picture is expected for a Warning.
                                shown = f.Text & "|" & Ctl(f, "txtMessage").Text & "|" & Ctl(f, "lblClass").Text & "|" & Ctl(f, "fraDetail").Visible & "|" & Ctl(f, "picAttention").Visible
                                Click(f, "cmdOK")
                            End Sub)
        GErrorMessage.Display(NewError(EErrorLevel.Warning, "D:"))
        Assert.Equal("Error|Disk full|Class:  GExport|True|True", shown)
    End Sub

    <Fact>
    Public Sub GErrorMessage_message_boxes_show_the_error_and_its_information()
        Dim boxes As New List(Of String)
        ' vbCrLf is turned into a slash, so a double slash marks an empty line between the parts
        ' of the message.
        Dim log As Action(Of Form) = Sub(m)
                                         boxes.Add(m.Text & "|" & MsgText(m).Replace(vbCrLf, "/"))
                                         m.Close()
                                     End Sub
        OnShown("MessageBoxForm", log)
        ' With False, Display uses a message box instead of frmError. Critical and plain error
        ' levels are both titled Error.
        GErrorMessage.Display(NewError(EErrorLevel.ELCritical, "D:"), False)
        OnShown("MessageBoxForm", log)
        ' An empty info leaves only "Disk full".
        GErrorMessage.Display(NewError(EErrorLevel.ErrorLevel, ""), False)
        OnShown("MessageBoxForm", log)
        ' A single text message is titled Error too.
        GErrorMessage.DisplaySingleMessage("Saved")
        OnShown("MessageBoxForm", Sub(m)
                                      boxes.Add(m.Text & "|" & MsgText(m).Replace(vbCrLf, "/"))
                                      ' The Yes button is found by its text, and
                                      ' DisplayAdvertWithContinu is expected to return
                                      ' MsgBoxResult.Yes for it.
                                      DirectCast(m.Controls.Cast(Of Control).First(Function(c) c.Text = "Yes"), Button).PerformClick()
                                  End Sub)
        Assert.Equal(MsgBoxResult.Yes, GErrorMessage.DisplayAdvertWithContinu(NewError(EErrorLevel.Warning, "D:")))
        Assert.Equal({"Error|Disk full//Information: D:", "Error|Disk full", "Error|Saved",
                      "Warning|Disk full//Information: D://Do you want to continue?"}, boxes.ToArray())
    End Sub

    <Fact>
    Public Sub ShowFolders_and_PicBrowser_give_the_chosen_path()
        ' A picture in a fresh temp folder gives both browsers a known path to accept.
        Dim dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "guipic")
        IO.Directory.CreateDirectory(dir)
        Dim pic As String = IO.Path.Combine(dir, "a.bmp")
        Using b As New Bitmap(2, 2)
            b.Save(pic)
        End Using
        ' The dialog is accepted through its AcceptButton without any change, so the folder passed
        ' in comes back.
        OnShown("", Sub(f) f.AcceptButton.PerformClick())
        Assert.Equal(dir, GGUI.ShowFolders("Pick", dir))

        Dim name As String = pic
        OnShown("", Sub(f)
                        LetThumbnailsFinish()
                        f.AcceptButton.PerformClick()
                    End Sub)
        ' PicBrowser starts at name and writes the accepted path back, returning True.
        Assert.True(GGUI.PicBrowser(name))
        Assert.Equal(pic, name)
    End Sub
End Class
