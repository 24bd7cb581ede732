Imports GUI

''' <summary> GGUI's field checks and the helper classes, with the rules they rest on. </summary>
Public Class HelperTests
    ''' <summary>
    ''' xUnit creates a new instance of the class for each test, so this call runs before every test
    ''' in the class.
    ''' </summary>
    Public Sub New()
        GU()
    End Sub

    ''' <summary>
    ''' Builds date text through the library's own GBDate formatting, so the field checks below get
    ''' text in the form they expect rather than a ToString that depends on the culture.
    ''' </summary>
    Private Shared Function DateText(ByVal d As Date) As String
        Return New GBasic.GBDate(d).DateFormatString()
    End Function

    <Fact>
    Public Sub NODATE_and_the_date_check_need_the_full_width_of_the_pattern()
        ' The separator comes from the running culture, so the expected blank pattern follows
        ' whatever culture the test runs under.
        Dim sep As String = Globalization.CultureInfo.CurrentCulture.DateTimeFormat.DateSeparator
        ' Two spaces, separator, two spaces, separator, four spaces: with a one-character
        ' separator that is ten characters, the width of a two-digit day, a two-digit month and a
        ' four-digit year.
        Assert.Equal("  " & sep & "  " & sep & "    ", GU.NODATE)
        Assert.True(GU.IsDateFieldValid(DateText(#3/5/2024#)))
        ' The custom format gives 5/3/2024, eight characters. That is shorter than the full
        ' pattern, so the check rejects it although it names a real day.
        Assert.False(GU.IsDateFieldValid(#3/5/2024#.ToString("d/M/yyyy")))
        Assert.False(GU.IsDateFieldValid(GU.NODATE))
    End Sub

    <Fact>
    Public Sub Number_and_time_checks_hold_their_ranges_and_formats()
        ' 2000000000 fits a 32-bit signed integer and 3000000000 does not, so this check is
        ' bounded by that range.
        Assert.True(GU.IsLongFieldValid("2000000000"))
        Assert.False(GU.IsLongFieldValid("3000000000"))
        Assert.False(GU.IsLongFieldValid("1.5"))
        ' 32767 is the largest 16-bit signed value, and 40000 lies past it.
        Assert.True(GU.IsIntegerFieldValid("32767"))
        Assert.False(GU.IsIntegerFieldValid("40000"))
        Assert.True(GU.IsDoubleFieldValid("1.5"))
        Assert.False(GU.IsDoubleFieldValid("x"))
        Assert.True(GU.IsTimeFieldValid("09:30"))
        ' The hour needs two digits; a single-digit hour fails even though it is a real time.
        Assert.False(GU.IsTimeFieldValid("9:30"))
        Assert.False(GU.IsTimeFieldValid("ab:cd"))
        Assert.True(GU.IsYearFieldValid("2030"))
        ' 1899 lies below the accepted range, while 2030 lies inside it.
        Assert.False(GU.IsYearFieldValid("1899"))
        Assert.False(GU.IsYearFieldValid("abc"))
        Assert.False(GU.IsMonthFieldValid("40000"))
        Assert.False(GU.IsMonthFieldValid("13"))
        Assert.True(GU.IsDayFieldValid("31"))
        ' Empty text is rejected rather than read as zero.
        Assert.False(GU.IsDayFieldValid(""))
    End Sub

    <Fact>
    Public Sub IsPeriodFieldValid_marks_both_labels_when_the_end_is_before_the_start()
        Dim l1 As New Label, l2 As New Label
        ' The end date is a week before the start date, so both labels turn red.
        Assert.False(GU.IsPeriodFieldValid(DateText(#3/9/2024#), DateText(#3/2/2024#), l1, l2))
        Assert.Equal({Color.Red, Color.Red}, {l1.ForeColor, l2.ForeColor})
        ' Each call rewrites both colours, so a valid period resets labels left red by the
        ' previous call.
        Assert.True(GU.IsPeriodFieldValid(DateText(#3/2/2024#), DateText(#3/9/2024#), l1, l2))
        Assert.Equal({SystemColors.ControlText, SystemColors.ControlText}, {l1.ForeColor, l2.ForeColor})
        ' Start text that does not parse marks only the first label. The second label keeps its
        ' normal colour.
        Assert.False(GU.IsPeriodFieldValid("x", DateText(#3/9/2024#), l1, l2))
        Assert.Equal({Color.Red, SystemColors.ControlText}, {l1.ForeColor, l2.ForeColor})
        Assert.True(GU.IsTimePeriodFieldValid("08:00", "09:30", l1, l2))
        ' Times follow the same ordering rule: a 10:00 start after a 09:30 end fails.
        Assert.False(GU.IsTimePeriodFieldValid("10:00", "09:30", l1, l2))
    End Sub

    <Fact>
    Public Sub SetEnabled_greys_a_disabled_field()
        Dim t As New TextBox
        ' SetEnabled changes the back colour as well as Enabled: grey Control when disabled,
        ' Window when enabled.
        GU.SetEnabled(t, False)
        Assert.False(t.Enabled)
        Assert.Equal(SystemColors.Control, t.BackColor)
        GU.SetEnabled(t, True)
        Assert.True(t.Enabled)
        Assert.Equal(SystemColors.Window, t.BackColor)
    End Sub

    <Fact>
    Public Sub GTranslator_reads_each_domain_of_the_catalogue()
        Dim t As GTranslator = GU.Translator
        Assert.Equal("Printing failed", t.GetGlobalMessage(EGGUIDglobalMessages.EGUPrintingFailed))
        Assert.Equal("March", t.GetMonthLabel(EGUIMonthLabel.EGUIMLMarch))
        Assert.Equal("Mar", t.GetMonthShortLabel(EGUIMonthLabel.EGUIMLMarch))
        Assert.Equal("Sunday", t.GetDayLabel(EGUIDaylabel.EGUIEDLSunday))
        Assert.Equal("Sun", t.GetDayShortLabel(EGUIDaylabel.EGUIEDLSunday))
        ' The singular and plural come from separate entries for the same key.
        Assert.Equal("week", t.GetDateTimeLabel(EGUIDateTimeLabel.EGUIDTLWeek))
        Assert.Equal("weeks", t.GetDateTimeLabelPlural(EGUIDateTimeLabel.EGUIDTLWeek))
    End Sub

    <Fact>
    Public Sub GetCleanMessage_drops_the_first_ampersand_and_one_trailing_colon()
        Dim t As GTranslator = GU.Translator
        Assert.Equal("Save", t.GetCleanMessage("&Save:"))
        ' Spaces around the text are trimmed along with the colon.
        Assert.Equal("Code", t.GetCleanMessage(" Code :"))
        ' Only the first ampersand and one colon go, so "&A&B::" keeps its inner ampersand and one
        ' colon.
        Assert.Equal("A&B:", t.GetCleanMessage("&A&B::"))
        ' Nothing comes back as an empty string, not as Nothing.
        Assert.Equal("", t.GetCleanMessage(Nothing))
    End Sub

    <Fact>
    Public Sub GForm_Title_puts_only_the_given_parts_in_brackets()
        Dim f As New GForm With {.Frm = New Form}
        ' The season values are shared state. With the label empty, the title falls back to the
        ' season code.
        GBasic.GGBasic.GB.ActiveSeasonLabel = ""
        GBasic.GGBasic.GB.ActiveSeasonCode = "S24"
        f.Title(GPLApplication.ApplicationEnum.Sale, "", "", "")
        ' Application name, then " : ", then the season code, with no brackets when no other part
        ' is given.
        Assert.Equal("Sale : S24", f.Frm.Text)
        GBasic.GGBasic.GB.ActiveSeasonLabel = "Summer"
        ' Once a season label is set, it takes the place of the code. The fifth argument follows
        ' the application name, and the third goes alone in brackets.
        f.Title(GPLApplication.ApplicationEnum.Sale, "", "Model", "", "Desk1")
        Assert.Equal("Sale Desk1 : Summer [Model]", f.Frm.Text)
        ' The second and fourth arguments share the brackets, joined by " : ".
        f.Title(GPLApplication.ApplicationEnum.Sale, "Co", "", "anna")
        Assert.Equal("Sale : Summer [Co : anna]", f.Frm.Text)
        ' Clears the shared season values so later tests do not see them.
        GBasic.GGBasic.GB.ActiveSeasonLabel = ""
        GBasic.GGBasic.GB.ActiveSeasonCode = ""
        f.Size()
        Assert.Equal(New Size(800, 600), f.Frm.Size)
        ' Size also centres the form horizontally. On a 1920-pixel-wide screen, Left is (1920 −
        ' 800) \ 2 = 560.
        Assert.Equal((Screen.PrimaryScreen.Bounds.Width - 800) \ 2, f.Frm.Left)
    End Sub

    <Fact>
    Public Sub GDeleteList_pads_the_code_to_Tabul_and_cuts_a_longer_one()
        Dim del As New GDeleteList
        Dim s As String = "AB:Foo"
        ' AddItem rewrites its argument, so s is read back afterwards.
        del.AddItem(s)
        ' With the default Tabul, the two-character code before the colon is padded to 22
        ' characters.
        Assert.Equal("AB" & Space(20) & ":Foo", s)
        del.Tabul = 3
        s = "ABCDE:Foo"
        ' A code longer than Tabul is cut to Tabul characters: ABCDE becomes ABC.
        del.AddItem(s)
        Assert.Equal("ABC:Foo", s)
        s = "no colon"
        ' Text without a colon is left as it was.
        del.AddItem(s)
        Assert.Equal("no colon", s)
    End Sub

    <Fact>
    Public Sub GXArray_keeps_its_bounds_through_Redim_and_Insert()
        Dim x As New GXArray
        ' Rows run 1 to 3 and columns 1 to 2, read back by dimension number.
        x.Redim(1, 3, 1, 2)
        Assert.Equal({1, 3, 1, 2}, {x.LowerBound(1), x.UpperBound(1), x.LowerBound(2), x.UpperBound(2)})
        x(1, 1) = "a"
        x(3, 2) = Nothing
        ' A cell set to Nothing reads back as an empty string.
        Assert.Equal("", x(3, 2))
        Assert.True(x.IsEmpty(1, 2))
        ' Inserting at row 1 moves the existing rows down by one, so "a" goes from row 1 to row 2
        ' and the upper row bound grows from 3 to 4.
        x.Insert(1, 0)
        Assert.Equal(4, x.UpperBound(1))
        Assert.Equal("a", x(2, 1))
        x.Redim(1, 1, 1, 2)
        Assert.Equal(1, x.NumberOfRows)
        ' After the first Redim the column bounds are fixed. A later Redim may change rows but
        ' throws if the columns differ.
        Assert.Throws(Of ArgumentException)(Sub() x.Redim(1, 1, 0, 2))
        Assert.Throws(Of ArgumentException)(Sub() x.Redim(1, 1, 1, 3))
        ' Position 2 lies outside the single row that the last Redim left.
        Assert.Throws(Of ArgumentException)(Sub() x.Insert(2, 0))
        ' Only dimensions 1 and 2 exist.
        Assert.Throws(Of ArgumentException)(Function() x.UpperBound(3))
    End Sub

    <Fact>
    Public Sub GCollectionGXArray_finds_its_items_by_key_and_position()
        Dim c As New GCollectionGXArray
        Dim a As New GXArray, b As New GXArray
        c.Add(a, "a")
        c.Add(b, "b")
        ' Positions start at 1, so the second item added is at 2.
        Assert.Same(b, c(2))
        Assert.Same(a, c("a"))
        Assert.Equal(2, c.IndexOf(b))
        ' IndexOf returns 0 for an item that was never added.
        Assert.Equal(0, c.IndexOf(New GXArray))
        ' An unknown key gives Nothing instead of an exception.
        Assert.Null(c.FindItem("z"))
        Assert.True(c.ExistItem("b"))
        c.Remove("a")
        Assert.Equal(1, c.Count)
        Assert.False(c.ExistItem("a"))
    End Sub

    <Fact>
    Public Sub GExclusiveCheckList_keeps_one_item_checked()
        Dim x As GExclusiveCheckList = GU.ExclusiveCheckList
        Dim l As New CheckedListBox, m As New CheckedListBox
        l.Items.AddRange({"a", "b", "c"})
        m.Items.AddRange({"a", "b"})
        ' ItemCheck fires before the check state changes, which lets the handlers change the
        ' outcome.
        AddHandler l.ItemCheck, Sub(s, e) x.MakeExclusive(l, e)
        AddHandler m.ItemCheck, Sub(s, e) x.MakeExclusiveNotMandatory(m, e)
        ' FindSelectedItem returns a Short, and -1 when nothing is checked.
        Assert.Equal(-1S, x.FindSelectedItem(l))
        l.SetItemChecked(0, True)
        l.SetItemChecked(2, True)
        ' Checking item 2 unchecks item 0, so only the newest check stays.
        Assert.Equal(New Integer() {2}, l.CheckedIndices.Cast(Of Integer).ToArray())
        l.SetItemChecked(2, False)
        ' In mandatory mode the uncheck is refused, and item 2 stays checked.
        Assert.Equal(2S, x.FindSelectedItem(l))

        m.SetItemChecked(0, True)
        m.SetItemChecked(1, True)
        Assert.Equal(New Integer() {1}, m.CheckedIndices.Cast(Of Integer).ToArray())
        m.SetItemChecked(1, False)
        ' The not-mandatory handler allows the last check to be removed, leaving no item checked.
        Assert.Equal(-1S, x.FindSelectedItem(m))
    End Sub

    <Fact>
    Public Sub GStatusBar_shows_the_date_and_time_and_the_text_set()
        Dim f As New Form
        Dim bar As New StatusBar
        ' The bar is placed on a form, and disposing the form at the end disposes the bar with it.
        f.Controls.Add(bar)
        Dim s As New GStatusBar(bar)
        s.SetText("Ready")
        Assert.Equal({"Ready", Now.ToShortDateString()}, {bar.Panels(0).Text, bar.Panels(1).Text})
        ' The first panel holds the text, the second holds today's short date, and there are three
        ' panels in all.
        Assert.Equal(3, bar.Panels.Count)
        f.Dispose()
    End Sub

    <Fact>
    Public Sub GLaunch_runs_its_handler_once_the_message_loop_runs()
        Dim runs As Integer = 0
        Dim l As New GLaunch(Sub() runs += 1)
        ' The constructor does not run the handler itself.
        Assert.Equal(0, runs)
        ' Pumps the message loop for two seconds. A count of exactly one shows that the handler
        ' ran and did not repeat.
        Dim until As Date = Now.AddSeconds(2)
        While Now < until
            Application.DoEvents()
        End While
        Assert.Equal(1, runs)
    End Sub

    <Fact>
    Public Sub Icons_and_list_items_come_back_from_their_sources()
        Using ico As Icon = GGUI.ConvertImageToIcon(New Bitmap(16, 16))
            Assert.Equal(16, ico.Width)
        End Using
        ' The icon is read as a named resource of the test assembly.
        Using ico As Icon = GGUI.LoadIconFromAssembly("Blank.ico", GetType(HelperTests).Assembly)
            Assert.Equal(16, ico.Height)
        End Using
        Dim lst As New ListBox, cbo As New ComboBox
        lst.Items.AddRange({"a", "b"})
        cbo.Items.AddRange({"c", "d"})
        ' GetItemString takes a ListBox or a ComboBox and returns the item at a zero-based index.
        Assert.Equal("b", GU.GetItemString(lst, 1))
        Assert.Equal("c", GU.GetItemString(cbo, 0))
    End Sub
End Class
