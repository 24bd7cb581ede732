Option Strict Off
Option Explicit On

Friend Class frmDay
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Indexes into message group 21.
    ''' </summary>
    Private Enum ELabel
        ETitle = 0
    End Enum

    ' Set before ShowDialog. DayDate takes the chosen day only on OK.
    Public DayDate As GBasic.GBDate
    ''' <summary>
    ''' Like DayDate, Canceled is the caller's object, and the form writes to its Value.
    ''' </summary>
    Public Canceled As GBasic.GBBoolean
    Public StartDate As GBasic.GBDate
    Public EndDate As GBasic.GBDate

    Private Sub frmDay_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Me.Text = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDfrmDay, ELabel.ETitle)
        cmdOK.Text = GGlobal.GUII.Translator.GetGlobalMessage(GDeclaration.EGGUIDglobalMessages.EGUOK)
        cmdCancel.Text = GGlobal.GUII.Translator.GetGlobalMessage(GDeclaration.EGGUIDglobalMessages.EGUCancel)
        ' Only the days from StartDate to EndDate can be chosen.
        dtpDay.MinDate = StartDate.Value
        dtpDay.MaxDate = EndDate.Value
        ' A DayDate outside StartDate to EndDate is not shown. The picker keeps whatever value it
        ' has after the bounds are set.
        If DayDate.Value >= StartDate.Value And DayDate.Value <= EndDate.Value Then
            dtpDay.Value = DayDate.Value
        End If
        ' Set at load so that closing from the title bar reads as a cancel.
        Canceled.Value = True
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' Date drops any time of day the picker value carries.
        DayDate.Value = dtpDay.Value.Date
        Canceled.Value = False
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Canceled.Value = True
        Me.Close()
    End Sub

End Class
