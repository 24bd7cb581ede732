Option Strict Off
Option Explicit On

Friend Class frmDate
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Indexes into message group 22.
    ''' </summary>
    Private Enum ELabel
        ETitle = 0
        ElblDate = 1
        EDateOut = 2
    End Enum

    ' The date goes back through dd.Value, and only on OK.
    Private dd As GBasic.GBDate
    Private mindd As GBasic.GBDate
    Private maxdd As GBasic.GBDate
    ''' <summary>
    ''' These hold the caller's own objects, so writing to dd.Value and mcanceled.Value is how the
    ''' result reaches the caller.
    ''' </summary>
    Private mcanceled As GBasic.GBBoolean

    Public Sub Init(ByVal d As GBasic.GBDate, ByVal minDate As GBasic.GBDate, ByVal maxDate As GBasic.GBDate, ByVal canceled As GBasic.GBBoolean, ByVal DateLabel As String, ByVal Title As String)
        dd = d
        mindd = minDate
        maxdd = maxDate
        mcanceled = canceled
        ' Closing the window from its title bar counts as a cancel.
        mcanceled.Value = True
        mskDate.Text = d.DateFormatString()
        lblStatus.Visible = False
        Me.Text = Title
        lblDate.Text = DateLabel
        ' LoadMessage must follow the Title and DateLabel assignments, because it fills only those
        ' left empty with the default texts.
        LoadMessage()
        ' This first check means OK starts enabled only if the initial text is a date within the
        ' bounds.
        Updatecontext()
    End Sub

    Private Sub LoadMessage()
        If Me.Text = "" Then Me.Text = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDfrmDate, ELabel.ETitle)
        If lblDate.Text = "" Then lblDate.Text = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDfrmDate, ELabel.ElblDate)
        lblStatus.Text = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDfrmDate, ELabel.EDateOut)
        cmdOK.Text = GGlobal.GUII.Translator.GetGlobalMessage(GDeclaration.EGGUIDglobalMessages.EGUOK)
        cmdCancel.Text = GGlobal.GUII.Translator.GetGlobalMessage(GDeclaration.EGGUIDglobalMessages.EGUCancel)
    End Sub

    Private Sub Updatecontext()
        Dim isvalid As Boolean
        Dim d As New GBasic.GBDate

        ' The text must first pass IsDateFieldValid. Only then is it converted with CDate and
        ' checked against both bounds. lblStatus, the out-of-range message, is updated only when
        ' the text passes that first check.
        isvalid = GGlobal.GUII.IsFieldValid(GGlobal.GUII.IsDateFieldValid(mskDate.Text), lblDate)
        If isvalid Then
            d.Value = CDate(mskDate.Text)
            ' Both bounds are inclusive, and And evaluates both comparisons. A date one day past
            ' maxdd fails, which shows lblStatus and disables OK.
            isvalid = GGlobal.GUII.IsFieldValid(d.IsSupOrEgalTo(mindd) And d.IsInfOrEgalTo(maxdd), lblDate)
            lblStatus.Visible = Not isvalid
        End If
        cmdOK.Enabled = isvalid
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        ' The date is parsed again from the box. OK can only be clicked when Updatecontext found
        ' the text valid.
        mcanceled.Value = False
        dd.Value = CDate(mskDate.Text)
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        mcanceled.Value = True
        Me.Close()
    End Sub

    Private Sub mskDate_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskDate.Change
        ' Every edit re-runs validation, so OK tracks the current text.
        Updatecontext()
    End Sub
End Class
