' Provides the program's shared user-interface services: start-up of the basic and message layers,
' modal dialogs that ask for dates, periods, amounts, choices and items, field validators that
' colour their labels, plain-text printing, icon and file or folder browsing, mail sending and PDF
' export of reports. Init must run before anything that reads MMessage or NODATE, because it loads
' the message base and builds the blank date mask. The dialog methods hand their values to a form,
' show it modally, and return results through ByRef arguments or the return value. Printing keeps
' its document, the remaining text, the font and a failure flag in shared fields, and the
' PrintPage handler uses them up page by page, so only one print job can run at a time.
Imports System.Globalization
Imports System.Drawing.Printing
Imports GBasic.GGBasic
Imports GDeclaration
Imports System.Net.Mail
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Public Class GGUI
    ''' <summary>
    ''' Set by Init from the global message catalogue. It stays Nothing on an instance whose Init
    ''' finds the global start-up already done.
    ''' </summary>
    Public MMessage As GBasic.GMMessage
    Public Translator As New GTranslator
    Public ExclusiveCheckList As New GExclusiveCheckList
    ''' <summary>
    ''' A fixed light grey with all three channels at 238 of 255.
    ''' </summary>
    Public ReadOnly Property GGrey() As Color
        Get
            Return Color.FromArgb(238, 238, 238)
        End Get
    End Property
    ''' <summary>
    ''' Returns False when the basic layer, the message base or the application layer fails to
    ''' start. The global part runs only while GGlobal.InitOK is False, and it sets that flag after
    ''' the attempt whatever the result, so a later call skips straight to the date mask and the
    ''' application start.
    ''' </summary>
    Function Init() As Boolean
        Dim DBName As String = Nothing
        Init = True
        'on init GBasic avant
        If Not GGlobal.InitOK Then
            Init = UpgradeSupport.GBasicGBGlobal_definst.GB.Init(True)
            If Init = True Then
                ' The GUI settings file lives in the INI folder under GPath. The Database/Message
                ' entry read from it falls back to the relative path given when nothing is stored.
                GGlobal.Config.Init(UpgradeSupport.GBasicGBGlobal_definst.GB.GPath & "\INI\GUI.ini")
                GGlobal.Config.ReadString("Database", "Message", "Message\GMGUI.mdb", DBName, False)
                ' The message database is resolved against G7Path, while the settings file is
                ' resolved against GPath.
                Dim f As String = UpgradeSupport.GBasicGBGlobal_definst.GB.G7Path & "\" & DBName
                Init = GGlobal.GlobMMessage.Init(f)
                MMessage = GGlobal.GlobMMessage
                ' On failure, the error message names the method and the full database path that
                ' could not be opened.
                If Not Init Then UpgradeSupport.GBasicGBGlobal_definst.GB.ErrorInitMessage(GBasic.GGBasic.MessageForInit(GBasic.GGBasic.EInitMessages.InitMessageNoAccess) & " GUI", Me.GetType().Name, System.Reflection.MethodBase.GetCurrentMethod.Name, f)
            End If
            GGlobal.InitOK = True
        End If
        'on init GUI
        _NODATE = InitNodate()

        'init GPLApplication
        If Init Then Init = UpgradeSupport.GGPLApplication_definst.Init()
    End Function
    Private _NODATE As String
    ''' <summary>
    ''' Builds a blank mask shaped like the culture's short date. For example, "dd/MM/yyyy" with "/"
    ''' splits into lengths 2, 2 and 4, giving two spaces, "/", two spaces, "/" and four spaces,
    ''' which is 10 characters.
    ''' </summary>
    Private Function InitNodate() As String
        Dim DateInfoFormat As System.Globalization.DateTimeFormatInfo
        Dim DateSeparator As String
        Dim d() As String
        Dim ld, lm, ly As Integer
        ' Passing True for useUserOverride makes the user's own short-date settings count, not
        ' only the culture's stock format.
        DateInfoFormat = New CultureInfo(System.Globalization.CultureInfo.CurrentCulture.Name, True).DateTimeFormat
        DateSeparator = DateInfoFormat.DateSeparator
        d = DateInfoFormat.ShortDatePattern.Split(New String() {DateSeparator}, System.StringSplitOptions.None)
        ' A one-letter part such as "d" or "M" is widened to 2, so "M/d/yyyy" gives the same
        ' 10-character mask as "MM/dd/yyyy". The first three split parts are used, in the
        ' culture's order.
        ld = IIf(d(0).Length = 1, 2, d(0).Length)
        lm = IIf(d(1).Length = 1, 2, d(1).Length)
        ly = IIf(d(2).Length = 1, 2, d(2).Length)
        Return New String(" "c, ld) & DateSeparator & New String(" "c, lm) & DateSeparator & New String(" "c, ly)
    End Function


#Region "Dialogue"
    ''' <summary>
    ''' The date, the bounds and the cancel flag are passed to the form as objects. Nothing is read
    ''' back here, so any result reaches the caller only through those objects.
    ''' </summary>
    Public Sub AskDate(ByRef d As GBasic.GBDate, ByRef minDate As GBasic.GBDate, ByRef maxDate As GBasic.GBDate, ByRef canceled As GBasic.GBBoolean, Optional ByRef DateLabel As String = "", Optional ByRef Title As String = "")
        Dim frmi As New frmDate
        frmi.Init(d, minDate, maxDate, canceled, DateLabel, Title)
        frmi.ShowDialog()
    End Sub

    ''' <summary>
    ''' The amount object goes to the form. The caller gets the dialog result and judges from it
    ''' whether the amount was accepted.
    ''' </summary>
    Public Function AskAmount(ByRef [Amount] As GBasic.GBDouble, ByVal [ViewFormat] As String, ByVal [Title] As String, ByVal [AmountLabel] As String, ByVal [Icon] As System.Drawing.Icon) As System.Windows.Forms.DialogResult
        Dim frmi As New frmAmount()
        frmi.Init([Amount], [ViewFormat], [Title], [AmountLabel], [Icon])
        Return frmi.ShowDialog()
    End Function
    Public Sub AskPeriod(ByRef d1 As GBasic.GBDate, ByRef d2 As GBasic.GBDate, ByRef minDate As GBasic.GBDate, ByRef maxDate As GBasic.GBDate, ByRef canceled As GBasic.GBBoolean, ByRef Title As String)
        Dim frmp As New frmPeriod
        frmp.Init(d1, d2, minDate, maxDate, canceled, Title)
        frmp.ShowDialog()
    End Sub
    ''' <summary>
    ''' The choice is copied back whatever button closed the form, so callers should check the
    ''' returned DialogResult before using it.
    ''' </summary>
    Public Function AskChoice(ByVal possibleChoices As List(Of String), ByVal Title As String, ByVal Icon As Icon, ByVal defaultChoice As Integer, ByRef choice As Integer) As DialogResult
        Dim frm As New FrmRadioList
        frm.Init(possibleChoices, Title, Icon, defaultChoice)
        AskChoice = frm.ShowDialog()
        choice = frm.choice
    End Function


    ''' <summary>
    ''' Shows one radio entry per flag in possibleModes and maps the picked entry back to its mode.
    ''' For example, modes A Or C with default C give the list [A, C], the map {0:A, 1:C} and
    ''' default index 1; picking index 1 returns C.
    ''' </summary>
    Public Function AskLinkEditionMode(ByVal possibleModes As ELinkEditionMode _
                                      , ByVal Title As String, _
                                         ByVal Icon As Icon, _
                                         ByVal defaultMode As ELinkEditionMode, _
                                         ByRef selectedMode As ELinkEditionMode) As DialogResult

        Dim possibleChoices As Generic.List(Of String) = New Generic.List(Of String)
        Dim linkeditionModes As Generic.Dictionary(Of Integer, ELinkEditionMode) = New Generic.Dictionary(Of Integer, ELinkEditionMode)
        Dim defaultChoice As Integer

        Dim choice As Integer
        For Each l As ELinkEditionMode In System.Enum.GetValues(GetType(ELinkEditionMode))
            ' A flag counts as offered when all of its bits are set in possibleModes. An enum
            ' member whose value is 0 always passes this test.
            If (possibleModes And l) = l Then
                possibleChoices.Add(MMessage.FindMessage(EGUIDomain.EGUIDLinkEditionMode, l))
                ' The map records which mode each list position stands for, since skipped flags
                ' leave gaps in the enum order.
                linkeditionModes.Add(possibleChoices.Count - 1, l)
                ' When defaultMode is not among the offered modes, defaultChoice stays 0 and the
                ' first entry is preselected.
                If l = defaultMode Then defaultChoice = possibleChoices.Count - 1
            End If
        Next

        AskLinkEditionMode = AskChoice(possibleChoices, Translator.GetGlobalMessage(GDeclaration.EGGUIDglobalMessages.EGUEditionMode) & " - " & Title, Icon, defaultChoice, choice)
        ' selectedMode keeps its incoming value unless the user confirms with OK.
        If AskLinkEditionMode = Windows.Forms.DialogResult.OK Then
            selectedMode = linkeditionModes(choice)
        End If

    End Function
    ''' <summary>
    ''' Packs the separate arguments into an AskItemsParams object and delegates to the overload
    ''' that takes that object.
    ''' </summary>
    Public Function AskItems(ByVal list As System.Collections.IList, ByVal defaultSelectedItems As System.Collections.IList, _
                                  ByVal formTitle As String, _
                                  ByVal listTitle As String, _
                                  ByVal selectionMode As SelectionMode, _
                                 ByVal showFilter As Boolean, _
                                 ByVal SortList As Boolean, _
                                 ByVal icon As System.Drawing.Icon) As Object()

        Dim params As New AskItemsParams()
        params.List = list
        params.DefaultSelectedItems = defaultSelectedItems
        params.FormTitle = formTitle
        params.ListTitle = listTitle
        params.SelectionMode = selectionMode
        params.ShowFilter = showFilter
        params.SortList = SortList
        params.Icon = icon
        Return AskItems(params)
    End Function

    ''' <summary>
    ''' Returns the form's selectedItems after the dialog closes, without checking which button the
    ''' user pressed.
    ''' </summary>
    Public Function AskItems(ByVal params As AskItemsParams) As Object()
        Dim frms As New frmItemList
        frms.Init(params)
        frms.ShowDialog()
        Return frms.selectedItems
    End Function

    ''' <summary> Ask for integer value </summary>
    Public Function AskInteger(ByVal minValue As Integer, ByVal maxValue As Integer, _
                               ByRef value As Integer, _
                               Optional ByVal Label As String = "", Optional ByVal title As String = "", Optional ByVal icon As Icon = Nothing) As DialogResult
        ' Only OK copies the form's value back to the caller. Every other way of closing the form
        ' is reported as Cancel and leaves value unchanged.
        Dim frms As New frmInteger(minValue, maxValue, Label, title, icon, value)
        If frms.ShowDialog() = Windows.Forms.DialogResult.OK Then
            value = frms.value
            Return Windows.Forms.DialogResult.OK
        End If
        Return Windows.Forms.DialogResult.Cancel
    End Function


    ''' <summary>
    ''' Links is a 1-based Collection, so the loop runs from 1 to Count. Each item is shown as-is in
    ''' the form's list.
    ''' </summary>
    Public Function ShowDeleteList(ByRef delList As GDeleteList, ByRef Links As Collection) As System.Windows.Forms.DialogResult
        Dim i As Int16
        Dim frmdl As New frmDeleteList
        frmdl.DeleteList = delList
        For i = 1 To Links.Count
            frmdl.lst.Items.Add(Links.Item(i))
        Next
        Return frmdl.ShowDialog()
    End Function


#End Region

#Region "Forms"
    ''' <summary>
    ''' The splash uses the form's single shared default instance, which UnloadSplash closes.
    ''' Refresh paints it at once so it appears before the caller goes on with start-up work.
    ''' </summary>
    Public Sub ShowSplash(ByVal Application As GPLApplication.ApplicationEnum)
        frmSplash.DefInstance.Application = Application
        frmSplash.DefInstance.Show()
        frmSplash.DefInstance.Refresh()
    End Sub

    ''' <summary>
    ''' The method reads nothing back from the form, so the chosen day and the cancel state reach
    ''' the caller only through the DayDate and canceled objects passed in.
    ''' </summary>
    Public Sub ShowDay(ByVal StartDate As GBasic.GBDate, ByVal EndDate As GBasic.GBDate, ByRef DayDate As GBasic.GBDate, ByRef canceled As GBasic.GBBoolean)
        Dim frmd As New frmDay
        frmd.DayDate = DayDate
        frmd.Canceled = canceled
        frmd.StartDate = StartDate
        frmd.EndDate = EndDate
        frmd.ShowDialog()
        frmd.Dispose()
    End Sub

    Public Sub UnloadSplash()
        frmSplash.DefInstance.Close()
    End Sub

    Public Sub ShowAbout(ByVal Application As GPLApplication.ApplicationEnum)
        Dim frma As New frmAbout
        frma.Application = Application
        frma.ShowDialog()
    End Sub

    ''' <summary>
    ''' Answer is read before Dispose so the value is taken while the form still exists. WindowCall
    ''' is accepted but not used here.
    ''' </summary>
    Public Sub ShowConfirm(ByVal WindowCall As Form, ByVal Question As String, ByRef Answer As EButtonOutput)
        Dim frmc As New frmConfirm
        frmc.Question = Question
        frmc.ShowDialog()
        Answer = frmc.Answer
        frmc.Dispose()
    End Sub
    Public Sub ShowPrintList(ByRef listItems() As String, ByRef destination As GReportViewer.DestinationEnum, ByRef item As String, Optional ByRef withButtons As Boolean = True, Optional ByRef Title As String = "")

        Dim listm As New GBasic.GCollectionGMessage
        Dim i As Integer = 0

        ' Wraps each string as a message whose first argument is 0 and whose second argument is
        ' its 0-based position, then passes the list to the collection overload.
        For Each listItem As String In listItems
            listm.Add(New GBasic.GMessage(0, i, listItem))
            i += 1
        Next

        ShowPrintList(listm, destination, item, withButtons, Title)

    End Sub

    ''' <summary>
    ''' After the modal form closes, its chosen destination and item are copied into the ByRef
    ''' arguments.
    ''' </summary>
    Public Sub ShowPrintList(ByRef listItems As GBasic.GCollectionGMessage, ByRef destination As GReportViewer.DestinationEnum, ByRef item As String, Optional ByRef withButtons As Boolean = True, Optional ByRef Title As String = "")
        Dim frmlist As New frmPrintList
        frmlist.Title = Title
        frmlist.withButtons = withButtons
        frmlist.listItems = listItems
        frmlist.ShowDialog()
        destination = frmlist.destination
        item = frmlist.item
    End Sub

#End Region

#Region "Field Validation"
    ''' <summary>
    ''' Checks CanFocus first so controls that cannot take focus return False without calling Focus.
    ''' Otherwise it returns Focus's own result.
    ''' </summary>
    Public Function SetFocus(ByRef c As Control) As Boolean
        If c.CanFocus Then
            SetFocus = c.Focus()
        Else
            SetFocus = False
        End If
    End Function

    ''' <summary>
    ''' Colours the label red when the field is invalid and restores the normal colour when it is
    ''' valid, then returns the validity unchanged so calls can be chained with And.
    ''' </summary>
    Public Function IsFieldValid(ByVal validity As Boolean, ByVal lbl As Control) As Boolean
        If validity Then
            If TypeOf lbl Is GroupBox Then
                ' A group box gets an empty colour so it inherits its parent's fore colour again
                ' instead of a fixed system colour.
                lbl.ForeColor = Nothing
            Else
                lbl.ForeColor = SystemColors.ControlText
            End If
        Else
            lbl.ForeColor = Color.Red
        End If
        Return validity
    End Function

    Public Function IsDateFieldValid(ByVal DateField As String) As Boolean
        ' Besides being a date, the trimmed text must be exactly as long as NODATE. With a
        ' 10-character mask, "1/2/2024" (8 characters) fails and "01/02/2024" passes.
        IsDateFieldValid = IsDate(Trim(DateField)) AndAlso Len(Trim(DateField)) = NODATE.Length
    End Function

    Public Function IsLongFieldValid(ByVal Field As String) As Boolean
        ' Both tests must pass: IsNumeric accepts forms such as "1,000" or values above the
        ' Integer range that Integer.TryParse rejects, for example "3000000000".
        If IsNumeric(Field) Then
            Dim l As Integer
            IsLongFieldValid = Integer.TryParse(Field, l)
        Else
            IsLongFieldValid = False
        End If
    End Function

    Public Function IsIntegerFieldValid(ByVal Field As String) As Boolean
        ' Limits the value to the Short range, so "40000" is numeric yet returns False.
        If IsNumeric(Field) Then
            Dim s As Short
            IsIntegerFieldValid = Short.TryParse(Field, s)
        Else
            IsIntegerFieldValid = False
        End If
    End Function

    Public Function IsDoubleFieldValid(ByVal Field As String) As Boolean
        ' IsNumeric screens the text first, and Double.TryParse then gives the final answer with
        ' the current culture.
        If IsNumeric(Field) Then
            Dim dbl As Double
            IsDoubleFieldValid = Double.TryParse(Field, dbl)
        Else
            IsDoubleFieldValid = False
        End If
    End Function

    Public Function IsTimeFieldValid(ByVal TimeField As String, Optional ByVal TFormat As String = "00:00") As Boolean
        ' The trimmed text must be as long as the format, so with "00:00" the value "9:30" (4
        ' characters) fails and "09:30" passes.
        Return IsDate(VB6.Format(Trim(TimeField), TFormat)) And Len(Trim(TimeField)) = Len(TFormat)
    End Function

    Public Function IsYearFieldValid(ByVal Field As String) As Boolean
        If IsNumeric(Field) AndAlso Math.Abs(CDbl(Field)) <= Short.MaxValue Then
            ' This range is inclusive. Empty text, text that is no number and a number beyond the
            ' Short range return False.
            IsYearFieldValid = CShort(Field) >= 1900 And CShort(Field) <= 2030
        End If
    End Function

    Public Function IsMonthFieldValid(ByVal Field As String) As Boolean
        ' Non-numeric text, or a number beyond the Short range, leaves the default False. In
        ' range, only 1 to 12 passes.
        If IsNumeric(Field) AndAlso Math.Abs(CDbl(Field)) <= Short.MaxValue Then
            IsMonthFieldValid = CShort(Field) >= 1 And CShort(Field) <= 12
        End If
    End Function

    Public Function IsDayFieldValid(ByVal Field As String) As Boolean
        If IsNumeric(Field) AndAlso Math.Abs(CDbl(Field)) <= Short.MaxValue Then
            ' The day is checked alone against 1 to 31 and does not depend on the month, so "31"
            ' passes even for a 30-day month.
            IsDayFieldValid = CShort(Field) >= 1 And CShort(Field) <= 31
        End If
    End Function

    Public Function IsPeriodFieldValid(ByVal StartField As String, ByVal EndField As String, ByVal lblStart As Control, ByVal lblEnd As Control) As Boolean
        Dim valid As Boolean
        Dim startDate As New GBasic.GBDate
        Dim endDate As New GBasic.GBDate
        valid = True
        ' And, not AndAlso, evaluates both checks so that both labels are coloured even when the
        ' first field is already invalid.
        valid = valid And IsFieldValid(IsDateFieldValid(StartField), lblStart)
        valid = valid And IsFieldValid(IsDateFieldValid(EndField), lblEnd)
        If valid Then
            ' The dates are converted only after both texts have passed the date check, so CDate
            ' gets well-formed input.
            startDate.Value = CDate(StartField)
            endDate.Value = CDate(EndField)
            ' GBDate's order test decides whether the period is accepted, and both labels are
            ' recoloured together with its result.
            valid = startDate.IsInfOrEgalTo(endDate)
            IsFieldValid(valid, lblStart)
            IsFieldValid(valid, lblEnd)
        End If
        IsPeriodFieldValid = valid
    End Function

    Public Function IsTimePeriodFieldValid(ByVal StartField As String, ByVal EndField As String, ByVal lblStart As Control, ByVal lblEnd As Control, Optional ByVal TFormat As String = "00:00") As Boolean
        Dim valid As Boolean
        Dim startTime As New GBasic.GBDate
        Dim endTime As New GBasic.GBDate
        valid = True
        valid = valid And IsFieldValid(IsTimeFieldValid(StartField, TFormat), lblStart)
        valid = valid And IsFieldValid(IsTimeFieldValid(EndField, TFormat), lblEnd)
        If valid Then
            ' CDate of a time-only text gives the same default date for both values, so the
            ' comparison depends on the times alone.
            startTime.Value = CDate(StartField)
            endTime.Value = CDate(EndField)
            valid = startTime.IsInfOrEgalTo(endTime)
            IsFieldValid(valid, lblStart)
            IsFieldValid(valid, lblEnd)
        End If
        IsTimePeriodFieldValid = valid
    End Function

    ''' <summary>
    ''' The background turns window-white when enabled and control-grey when disabled. Any exception
    ''' from either step is swallowed.
    ''' </summary>
    Public Sub SetEnabled(ByVal component As Control, ByVal enabled As Boolean)
        Try
            With component
                .BackColor = IIf(enabled, SystemColors.Window, SystemColors.Control)
            End With
            component.Enabled = enabled
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The blank date mask built by Init. It is Nothing until Init has run, and IsDateFieldValid
    ''' uses its length.
    ''' </summary>
    Public ReadOnly Property NODATE() As String
        Get
            NODATE = _NODATE
        End Get
    End Property

    ''' <summary>
    ''' Blank mask of 8 characters for an hours, minutes and seconds field.
    ''' </summary>
    Public ReadOnly Property NOHOURMINSEC() As String
        Get
            NOHOURMINSEC = "  :  :  "
        End Get
    End Property

    Public ReadOnly Property NOHOURMIN() As String
        Get
            ' Blank mask of 5 characters for an hours and minutes field, the same length as the
            ' default "00:00" time format.
            NOHOURMIN = "  :  "
        End Get
    End Property
#End Region

#Region "Misc GUI"
    ''' <summary> Convert an image to an icon </summary>
    Public Shared Function ConvertImageToIcon(ByVal img As System.Drawing.Image) As Icon
        ' The image must really be a Bitmap, otherwise the cast throws InvalidCastException.
        Return Icon.FromHandle(CType(img, Bitmap).GetHicon)
    End Function

    Public Function GetItemString(ByVal Control As ListBox, ByVal Index As Integer) As String
        ' CStr converts the item at the given index, which throws when the index is outside the
        ' list.
        Return CStr(Control.Items(Index))
    End Function

    Public Function GetItemString(ByVal Control As ComboBox, ByVal Index As Integer) As String
        Return CStr(Control.Items(Index))
    End Function

    ''' <summary> Print a text directly to the default printer without having to create an other Print notifications </summary>
    ''' <param name="text">text to print</param>
    ''' <param name="font">font used to print the text</param>
    Public Shared Function PrintText(ByVal text As String, ByVal font As Font, Optional ByVal PrinterName As String = Nothing, Optional ByVal bLandscape As Boolean = False) As Boolean
        ' A new PrinterSettings starts on the default printer, so the printer changes only when a
        ' name is given.
        Dim Printer As New PrinterSettings

        With Printer
            If Not String.IsNullOrEmpty(PrinterName) Then
                ' Mono throws here for a printer it does not know, after taking the name; the
                ' print below then fails and says so.
                Try : .PrinterName = PrinterName : Catch : End Try
            End If
            .DefaultPageSettings.Landscape = bLandscape
        End With
        ' A print failure is reported by a message box inside the other overload and gives False.
        PrintText(text, font, Printer)
        ' Empty text prints nothing and still returns True, since the flag is reset before the
        ' text is tested.
        Return Not PrintFailed
    End Function
    ''' <summary> Print a text directly to the default printer without having to create an other Print notifications </summary>
    ''' <param name="text">text to print</param>
    ''' <param name="font">font used to print the text</param>
    ''' <param name="bShowStatus">if true, shows the printing status, else doesn't</param>
    Public Shared Sub PrintText(ByVal text As String, ByVal font As Font, ByVal Printer As PrinterSettings, Optional ByVal bShowStatus As Boolean = False)

        ' Cleared on every call so the result reflects only this job.
        PrintFailed = False
        If text <> "" Then

            PrintDocText = New System.Drawing.Printing.PrintDocument

            ' The PrintPage handler reads the text and font from these shared fields and shortens
            ' the text as pages are printed.
            TextToPrint = text
            FontToPrint = font

            With PrintDocText
                .PrinterSettings = Printer
                ' The document takes the printer's page settings, landscape included.
                .DefaultPageSettings = Printer.DefaultPageSettings
                If bShowStatus = False Then
                    ' StandardPrintController prints without the progress dialog shown by the
                    ' default controller.
                    .PrintController = New System.Drawing.Printing.StandardPrintController
                End If

                Try
                    ' Mono prints nowhere, and raises no error, on a printer it does not know.
                    If Not .PrinterSettings.IsValid Then Throw New InvalidPrinterException(.PrinterSettings)
                    .Print()
                Catch ex As Exception
                    PrintFailed = True
                    MsgBox(GGlobal.GUII.Translator.GetGlobalMessage(GDeclaration.EGGUIDglobalMessages.EGUPrintingFailed) & vbCrLf & vbCrLf & ex.Message, MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal)
                End Try
            End With
        End If
    End Sub

    ''' <summary>
    ''' Shared and declared WithEvents so the shared PrintPage handler is attached to whichever
    ''' document is assigned here.
    ''' </summary>
    Private Shared WithEvents PrintDocText As System.Drawing.Printing.PrintDocument
    Private Shared TextToPrint As String
    ''' <summary>
    ''' Set True by a failed print and read by the Boolean overload after printing.
    ''' </summary>
    Private Shared PrintFailed As Boolean
    Private Shared FontToPrint As Font
    Private Shared Sub PrintDocText_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocText.PrintPage
        Dim nLineFilled As Integer = 0
        Dim nCharFilled As Integer = 0
        ' The page is measured in points, from the paper's size in hundredths of an inch turned for
        ' landscape: Mono's printing Graphics draws in points whatever its PageUnit, and its
        ' PageBounds stay portrait. Top and bottom margins are equal and there is no side margin:
        ' 720 / 25.4 points is 10 mm, and the height loses twice that.
        e.Graphics.PageUnit = GraphicsUnit.Point
        ' For example, an A4 page of 827 by 1169 hundredths of an inch becomes 595.44 by 841.68
        ' points. The printable box starts about 28.35 points down and is about 784.99 points
        ' high; landscape swaps width and height first.
        Dim page As New SizeF(e.PageSettings.PaperSize.Width * 0.72F, e.PageSettings.PaperSize.Height * 0.72F)
        If e.PageSettings.Landscape Then page = New SizeF(page.Height, page.Width)
        Dim bound As New RectangleF(0.0F, CSng(720 / 25.4), page.Width, page.Height - CSng(1440 / 25.4))

        ' nCharFilled receives how many characters of the remaining text fit in the box, measured
        ' with the same format that is used to draw.
        e.Graphics.MeasureString(TextToPrint, FontToPrint, bound.Size, StringFormat.GenericTypographic, nCharFilled, nLineFilled)
        e.Graphics.DrawString(TextToPrint, FontToPrint, Brushes.Black, bound, StringFormat.GenericTypographic)
        ' Drops the characters already printed so the next page continues where this one stopped.
        TextToPrint = TextToPrint.Substring(nCharFilled)

        ' The print loop asks for another page while any text is left.
        e.HasMorePages = TextToPrint.Length > 0
    End Sub

#End Region

#Region "Icon Management"

    ''' <summary> Load an icon from the assembly resources </summary>
    ''' <param name="IconName">name of icon in the VS project</param>
    ''' <param name="assembly_">specify the assembly holding the icon or keep nothing to define it on the calling assembly</param>
    Public Shared Function LoadIconFromAssembly(ByVal IconName As String, ByVal assembly_ As Reflection.Assembly) As System.Drawing.Icon
        ' The resource name is the assembly's simple name, a dot and IconName. For example,
        ' assembly "Tools" and "Save.ico" give "Tools.Save.ico".
        Return New System.Drawing.Icon(assembly_.GetManifestResourceStream(assembly_.GetName.Name & "." & IconName))
    End Function
#End Region

#Region "Folder Browse"

    ''' <summary> Show the folder browser dialog to let the user choose a folder </summary>
    ''' <param name="title">if defined, text to show in the dialog box</param>
    ''' <param name="InitialPath">if defined, root path in the browser</param>
    Public Shared Function ShowFolders(Optional ByVal title As String = Nothing, Optional ByVal InitialPath As String = Nothing) As String
        Dim fb As New FolderBrowserDialog
        fb.ShowNewFolderButton = False
        fb.Description = title
        fb.SelectedPath = InitialPath
        ' Returns an empty string when the dialog is cancelled.
        If fb.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Return fb.SelectedPath
        Else
            Return ""
        End If
    End Function

    Public Shared ReadOnly Property FolderBrowserDialogMyNetworkPlaces() As FolderBrowserDialog
        Get
            Dim fb As New FolderBrowserDialog()

            ' Writes the dialog's non-public rootFolder field by reflection. If that field is not
            ' found, GetField returns Nothing and SetValue throws.
            fb.GetType().GetField("rootFolder", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(fb, CType(18, Environment.SpecialFolder))
            Return fb
        End Get
    End Property

#End Region

#Region "File Browse"

    ''' <summary> Show the file browse dialogue box to let the user choose a picture </summary>
    ''' <param name="PicFileName">in/out parameter. the browse dialogue box is initialized with PicFileName</param>
    Public Shared Function PicBrowser(ByRef PicFileName As String) As Boolean
        Dim bf As New OpenFileDialog
        ' Title and filter label come from the global message catalogue, and the filter allows
        ' only bmp, jpg and jpeg files.
        bf.Title = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDglobalMessages, EGGUIDglobalMessages.EGUTitleConfig)
        bf.Filter = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDglobalMessages, EGGUIDglobalMessages.EGUPicMask) & " (*.bmp;*.jpg;*.jpeg)|*.bmp;*.jpg;*.jpeg"
        bf.FilterIndex = 1
        bf.CheckPathExists = True
        bf.CheckFileExists = True
        Try
            ' An empty or malformed path makes FileInfo or Directory throw, and the catch then
            ' opens the dialog without a starting folder or file.
            Dim fi As New System.IO.FileInfo(Trim(PicFileName))
            bf.InitialDirectory = fi.Directory.FullName
            ' A path whose attributes are exactly Directory only sets the folder. Any other path
            ' is also preselected as the file name.
            If fi.Attributes <> System.IO.FileAttributes.Directory Then
                bf.FileName = fi.FullName
            End If
        Catch
        End Try
        If bf.ShowDialog <> Windows.Forms.DialogResult.OK Then
            Return False
        Else
            ' PicFileName is overwritten only when the user confirms with OK.
            PicFileName = bf.FileName
            Return True
        End If
    End Function
#End Region

#Region " Mail "

    ''' <summary> Send the mail on SMTP server </summary>
    ''' <param name="mailParam">Object with mail properties</param>
    ''' <remarks>Manage exception with messagebox</remarks>
    Public Shared Sub SendToEMail(ByVal mailParam As MSMailParam)
        ' Returns silently without sending when there are no parameters, no attachment or no
        ' recipients.
        If mailParam Is Nothing OrElse _
          String.IsNullOrEmpty(mailParam.MSMail_AttachmentName) OrElse _
          String.IsNullOrEmpty(mailParam.MSMail_ToList) Then Exit Sub

        Dim MailTo As String = String.Empty
        Dim parts() As String = Nothing
        Dim bMultiMailTo As Boolean = False

        ' Get First mail address
        If mailParam.MSMail_ToList.Contains(";") Then
            ' The first address of a ";"-separated list goes to the MailMessage constructor, and
            ' the remaining ones are added in the loop below.
            parts = mailParam.MSMail_ToList.Split(";"c)
            MailTo = parts(0)
            bMultiMailTo = True
        Else
            MailTo = mailParam.MSMail_ToList
        End If

        ' Instance mail message with from/to/subject/message
        Dim MailMSG As New MailMessage(mailParam.MSMail_From, MailTo, mailParam.MSMail_Subject, mailParam.MSMail_Message)

        ' If very simple One recipient, nothing more To do
        ' If more than one recipient --> add all recipients
        If bMultiMailTo Then
            For i As Integer = 1 To parts.Length - 1
                ' Entries that are blank after trimming are skipped, for example the empty piece
                ' after a trailing ";".
                If Not String.IsNullOrEmpty(parts(i).Trim) Then MailMSG.To.Add(parts(i))
            Next
        End If

        ' If Any CC --> Add all CC
        If Not String.IsNullOrEmpty(mailParam.MSMail_ccList) Then
            ' The CC and BCC lists follow the same split rule as the recipients, except that every
            ' piece, including the first, is added to the collection.
            If mailParam.MSMail_ccList.Contains(";") Then
                parts = mailParam.MSMail_ccList.Split(";"c)
                For Each CCMail As String In parts
                    If Not String.IsNullOrEmpty(CCMail.Trim) Then
                        MailMSG.CC.Add(CCMail)
                    End If
                Next
            Else
                MailMSG.CC.Add(mailParam.MSMail_ccList)
            End If
        End If

        ' If any BCC --> add all BCC
        If Not String.IsNullOrEmpty(mailParam.MSMail_bccList) Then
            If mailParam.MSMail_bccList.Contains(";") Then
                parts = mailParam.MSMail_bccList.Split(";"c)
                For Each BCCMail As String In parts
                    If Not String.IsNullOrEmpty(BCCMail.Trim) Then
                        MailMSG.Bcc.Add(BCCMail)
                    End If
                Next
            Else
                MailMSG.Bcc.Add(mailParam.MSMail_bccList)
            End If
        End If

        ' Request for Read notification of receive/read mail
        If mailParam.MSMail_DeliveryNotification Then
            ' Asks for delivery notices on both success and failure, and explicitly for none
            ' otherwise.
            MailMSG.DeliveryNotificationOptions = System.Net.Mail.DeliveryNotificationOptions.OnSuccess Or _
                                                System.Net.Mail.DeliveryNotificationOptions.OnFailure
        Else
            MailMSG.DeliveryNotificationOptions = System.Net.Mail.DeliveryNotificationOptions.None
        End If

        ' Add to Attachment or Attachments each path
        If mailParam.MSMail_AttachmentName.Contains(";") Then
            ' Each non-blank piece must be an existing file path. A failing path throws from the
            ' Attachment constructor, outside the Try below, so the exception reaches the caller.
            parts = mailParam.MSMail_AttachmentName.Split(";"c)
            For Each AttachMail As String In parts
                If Not String.IsNullOrEmpty(AttachMail.Trim) Then
                    MailMSG.Attachments.Add(New Attachment(AttachMail))
                End If
            Next
        Else
            ' Add Attachment
            MailMSG.Attachments.Add(New Attachment(mailParam.MSMail_AttachmentName))
        End If


        ' Send all message on Server
        Dim client As SmtpClient
        ' A port of 0 leaves the port to SmtpClient's own default.
        If mailParam.MSMail_Port = 0 Then
            client = New SmtpClient(mailParam.MSMail_Server)
        Else
            client = New SmtpClient(mailParam.MSMail_Server, mailParam.MSMail_Port)
        End If

        If mailParam.MSMail_SSL Then
            client.EnableSsl = True
        End If
        If Not String.IsNullOrEmpty(mailParam.MSMail_User) Then
            client.Credentials = New System.Net.NetworkCredential(mailParam.MSMail_User, mailParam.MSMail_Password)
        End If
        ' Only send errors are caught, and they are shown in a message box with the full exception
        ' text, not returned to the caller.
        Try
            client.Send(MailMSG)
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical)
        End Try
        ' Disposing the message also releases the attachment files it opened.
        MailMSG.Dispose()
        client.Dispose()
    End Sub

#End Region

#Region "MISC Crystal"

    ''' <summary> Save the ReportDocument to the disk on PDF file </summary>
    ''' <param name="reportdoc">Report</param>
    ''' <param name="filename">Name of file</param>
    Public Shared Sub SaveReportToPdf(ByVal reportdoc As CrystalDecisions.CrystalReports.Engine.ReportDocument, ByRef filename As String)
        ' Exports the whole report, since no page range is used, as a PDF file on disk.
        Dim Format As CrystalDecisions.Shared.PdfRtfWordFormatOptions
        Dim destination As CrystalDecisions.Shared.DiskFileDestinationOptions
        Dim exportOption As CrystalDecisions.Shared.ExportOptions

        ' Instance PDF options
        Format = CrystalDecisions.Shared.ExportOptions.CreatePdfRtfWordFormatOptions()
        destination = CrystalDecisions.Shared.ExportOptions.CreateDiskFileDestinationOptions()
        exportOption = New CrystalDecisions.Shared.ExportOptions
        ' and complete option
        Format.UsePageRange = False

        exportOption.ExportFormatOptions = Format

        ' An empty name falls back to a fixed path, and because filename is ByRef the caller sees
        ' the path that was used.
        If String.IsNullOrEmpty(filename) Then filename = "C:\file1.pdf"

        destination.DiskFileName = filename
        exportOption.ExportDestinationOptions = destination
        exportOption.ExportDestinationType = CrystalDecisions.Shared.ExportDestinationType.DiskFile
        exportOption.ExportFormatType = CrystalDecisions.Shared.ExportFormatType.PortableDocFormat

        ' export it
        reportdoc.Export(exportOption)
    End Sub


#End Region

End Class
