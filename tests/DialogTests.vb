Imports GUI

Public Class DialogTests
    <Fact>
    Public Sub AskPeriod_OK_gives_the_two_dates()
        Dim d1 As New GBasic.GBDate(#1/1/2020#), d2 As New GBasic.GBDate(#1/1/2020#)
        Dim canceled As New GBasic.GBBoolean
        OnShown("frmPeriod", Sub(f)
                                 Ctl(f, "mskDate1").Text = New GBasic.GBDate(#3/2/2024#).DateFormatString()
                                 Ctl(f, "mskDate2").Text = New GBasic.GBDate(#3/9/2024#).DateFormatString()
                                 Click(f, "cmdOK")
                             End Sub)
        GU.AskPeriod(d1, d2, New GBasic.GBDate(#1/1/2024#), New GBasic.GBDate(#12/31/2024#), canceled, "")
        Assert.False(canceled.Value)
        Assert.Equal(#3/2/2024#, d1.Value)
        Assert.Equal(#3/9/2024#, d2.Value)
    End Sub
End Class
