' A caller of GUI: asks for a period and prints it, or "canceled".
Module Program
    ''' <summary>
    ''' The dialog results are read back from the objects passed to AskPeriod: canceled.Value first,
    ''' then d1 and d2.
    ''' </summary>
    Sub Main()
        Dim G As New GUI.GUIGlobal
        If Not G.GU.Init() Then
            Console.WriteLine("GUI.Init failed")
            Return
        End If
        ' The proposed period runs from a week ago to today. minDate and maxDate lie one year on
        ' either side of today.
        Dim d1 As New GBasic.GBDate(Today.AddDays(-7))
        Dim d2 As New GBasic.GBDate(Today)
        Dim minDate As New GBasic.GBDate(Today.AddYears(-1))
        Dim maxDate As New GBasic.GBDate(Today.AddYears(1))
        Dim canceled As New GBasic.GBBoolean
        G.GU.AskPeriod(d1, d2, minDate, maxDate, canceled, "")
        If canceled.Value Then
            Console.WriteLine("canceled")
        Else
            Console.WriteLine(d1.Value.ToShortDateString() & " - " & d2.Value.ToShortDateString())
        End If
    End Sub
End Module
